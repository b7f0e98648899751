-- Admin: database schema (T-SQL).
-- Creates every table and column that the code in src/ reads or writes, and seeds the rows that
-- pages read by a fixed id, plus the user "admin". Batches are separated by lines holding only GO;
-- CREATE SCHEMA stands alone in its batch. Only int, bigint, bit and nvarchar are used. Every
-- column is NOT NULL with a default (texts N'', numbers and bits 0), because the code reads new
-- rows with CStr and "= 0". Localised columns exist for both languages the code switches
-- between: cz and en. zobrazit* (shown) are bit: the code writes 'True'/'False' into them.

CREATE SCHEMA [uvodni-strana]
GO
CREATE SCHEMA [aktuality]
GO
CREATE SCHEMA [projekty]
GO
CREATE SCHEMA [sluzby]
GO
CREATE SCHEMA [o-nas]
GO
CREATE SCHEMA [kontakt]
GO
CREATE SCHEMA [nastaveni]
GO
CREATE SCHEMA [users]
GO

-- =============================================================================================
-- Uvodni strana (home page)
-- =============================================================================================

-- Home page texts: Zaznam.ascx.vb (UvodniStrana_Zaznam) reads and writes the row id 100.
CREATE TABLE [uvodni-strana].[zaznam] (
    [id] int IDENTITY(1,1) NOT NULL PRIMARY KEY,
    [nadpiscz] nvarchar(max) NOT NULL DEFAULT N'',
    [nadpisen] nvarchar(max) NOT NULL DEFAULT N'',
    [textcz] nvarchar(max) NOT NULL DEFAULT N'',
    [texten] nvarchar(max) NOT NULL DEFAULT N''
)
GO

-- Slider: UvodniStrana_Slider_Seznam, UvodniStrana_Slider_Upravit, Slider_odstranit1.
-- istexttop: 0 = text at the top, 1 = at the bottom. Photo in Uvodni-strana\Slider\{id}\v{fotoverze}.
CREATE TABLE [uvodni-strana].[slider] (
    [id] int IDENTITY(1,1) NOT NULL PRIMARY KEY,
    [sort] int NOT NULL DEFAULT 0,
    [nadpiscz] nvarchar(max) NOT NULL DEFAULT N'',
    [nadpisen] nvarchar(max) NOT NULL DEFAULT N'',
    [istexttop] int NOT NULL DEFAULT 0,
    [zobrazitcz] bit NOT NULL DEFAULT 0,
    [zobraziten] bit NOT NULL DEFAULT 0,
    [fotoverze] int NOT NULL DEFAULT 0,
    [fotonazev] nvarchar(max) NOT NULL DEFAULT N'',
    [fotopripona] nvarchar(max) NOT NULL DEFAULT N''
)
GO

-- =============================================================================================
-- Aktuality (news)
-- =============================================================================================

-- News list page texts and the count shown on the home page: Aktuality-seznam.ascx.vb, row id 1.
CREATE TABLE [aktuality].[zaznam] (
    [id] int IDENTITY(1,1) NOT NULL PRIMARY KEY,
    [nadpiscz] nvarchar(max) NOT NULL DEFAULT N'',
    [nadpisen] nvarchar(max) NOT NULL DEFAULT N'',
    [textcz] nvarchar(max) NOT NULL DEFAULT N'',
    [texten] nvarchar(max) NOT NULL DEFAULT N'',
    [pocet_hlavni_strana] int NOT NULL DEFAULT 0
)
GO

-- News items: Aktuality_Seznam, Aktuality_Upravit, Odstranit. datum holds DateTime.Ticks.
-- Main photo in Aktuality\{id}\01\v{foto1verze}, attachment in Aktuality\{id}\Soubor\v{souborverze}.
-- kratkytext* is read by the list; no admin page writes it.
CREATE TABLE [aktuality].[list] (
    [id] int IDENTITY(1,1) NOT NULL PRIMARY KEY,
    [sort] int NOT NULL DEFAULT 0,
    [nadpiscz] nvarchar(max) NOT NULL DEFAULT N'',
    [nadpisen] nvarchar(max) NOT NULL DEFAULT N'',
    [kratkytextcz] nvarchar(max) NOT NULL DEFAULT N'',
    [kratkytexten] nvarchar(max) NOT NULL DEFAULT N'',
    [textcz] nvarchar(max) NOT NULL DEFAULT N'',
    [texten] nvarchar(max) NOT NULL DEFAULT N'',
    [datum] bigint NOT NULL DEFAULT 0,
    [zobrazitcz] bit NOT NULL DEFAULT 0,
    [zobraziten] bit NOT NULL DEFAULT 0,
    [foto_umisteni] int NOT NULL DEFAULT 0,
    [foto1verze] int NOT NULL DEFAULT 0,
    [foto1nazev] nvarchar(max) NOT NULL DEFAULT N'',
    [foto1pripona] nvarchar(max) NOT NULL DEFAULT N'',
    [souborpopiscz] nvarchar(max) NOT NULL DEFAULT N'',
    [souborpopisen] nvarchar(max) NOT NULL DEFAULT N'',
    [souborverze] int NOT NULL DEFAULT 0,
    [soubornazev] nvarchar(max) NOT NULL DEFAULT N'',
    [souborpripona] nvarchar(max) NOT NULL DEFAULT N'',
    [souborvelikost] int NOT NULL DEFAULT 0
)
GO

-- News photo gallery: Aktuality_Upravit (list, upload, reorder), the photo edit page
-- (Aktuality_foto_upravit: popis*, foto_umisteni, photo replace, as Projekty_foto_upravit does)
-- and Foto-odstranit.aspx. zaznamid = [aktuality].[list].id.
-- Photo in Aktuality\{zaznamid}\{id}\v{fotoverze}.
CREATE TABLE [aktuality].[fotogalerie] (
    [id] int IDENTITY(1,1) NOT NULL PRIMARY KEY,
    [zaznamid] int NOT NULL DEFAULT 0,
    [sort] int NOT NULL DEFAULT 0,
    [popiscz] nvarchar(max) NOT NULL DEFAULT N'',
    [popisen] nvarchar(max) NOT NULL DEFAULT N'',
    [foto_umisteni] int NOT NULL DEFAULT 0,
    [fotoverze] int NOT NULL DEFAULT 0,
    [fotonazev] nvarchar(max) NOT NULL DEFAULT N'',
    [fotopripona] nvarchar(max) NOT NULL DEFAULT N''
)
GO

-- =============================================================================================
-- Projekty (references)
-- =============================================================================================

-- References list page texts: projekty.seznam.ascx.vb (Projekty_seznam), row id 200.
CREATE TABLE [projekty].[zaznam] (
    [id] int IDENTITY(1,1) NOT NULL PRIMARY KEY,
    [nadpiscz] nvarchar(max) NOT NULL DEFAULT N'',
    [nadpisen] nvarchar(max) NOT NULL DEFAULT N'',
    [textcz] nvarchar(max) NOT NULL DEFAULT N'',
    [texten] nvarchar(max) NOT NULL DEFAULT N''
)
GO

-- Categories: Projekty_kategorie_seznam, Projekty_rocnik_upravit, Rocnik_odstranit, and the
-- category combo of Projekty_seznam (ORDER BY rok DESC; no admin page writes rok).
-- Photo in Projekty\{id}\Rocnik\v{fotoverze}.
CREATE TABLE [projekty].[kategorie] (
    [id] int IDENTITY(1,1) NOT NULL PRIMARY KEY,
    [sort] int NOT NULL DEFAULT 0,
    [rok] int NOT NULL DEFAULT 0,
    [nadpiscz] nvarchar(max) NOT NULL DEFAULT N'',
    [nadpisen] nvarchar(max) NOT NULL DEFAULT N'',
    [textcz] nvarchar(max) NOT NULL DEFAULT N'',
    [texten] nvarchar(max) NOT NULL DEFAULT N'',
    [zobrazitcz] bit NOT NULL DEFAULT 0,
    [zobraziten] bit NOT NULL DEFAULT 0,
    [fotoverze] int NOT NULL DEFAULT 0,
    [fotonazev] nvarchar(max) NOT NULL DEFAULT N'',
    [fotopripona] nvarchar(max) NOT NULL DEFAULT N''
)
GO

-- References: Projekty_seznam, Projekt_upravit, Projekty_foto_upravit (heading), Projekt_odstranit.
-- rokid = [projekty].[kategorie].id. Main photo in Projekty\{rokid}\{id}\Nahled\v{fotoverze}.
CREATE TABLE [projekty].[list] (
    [id] int IDENTITY(1,1) NOT NULL PRIMARY KEY,
    [rokid] int NOT NULL DEFAULT 0,
    [sort] int NOT NULL DEFAULT 0,
    [nadpiscz] nvarchar(max) NOT NULL DEFAULT N'',
    [nadpisen] nvarchar(max) NOT NULL DEFAULT N'',
    [kratkytextcz] nvarchar(max) NOT NULL DEFAULT N'',
    [kratkytexten] nvarchar(max) NOT NULL DEFAULT N'',
    [textcz] nvarchar(max) NOT NULL DEFAULT N'',
    [texten] nvarchar(max) NOT NULL DEFAULT N'',
    [zobrazitcz] bit NOT NULL DEFAULT 0,
    [zobraziten] bit NOT NULL DEFAULT 0,
    [foto_umisteni] int NOT NULL DEFAULT 0,
    [fotoverze] int NOT NULL DEFAULT 0,
    [fotonazev] nvarchar(max) NOT NULL DEFAULT N'',
    [fotopripona] nvarchar(max) NOT NULL DEFAULT N''
)
GO

-- Reference photo gallery: Projekt_upravit, Projekty_foto_upravit, Projekty_foto_odstranit.
-- projektid = [projekty].[list].id. Photo in Projekty\{rokid}\{projektid}\{id}\v{fotoverze}.
CREATE TABLE [projekty].[fotografie] (
    [id] int IDENTITY(1,1) NOT NULL PRIMARY KEY,
    [projektid] int NOT NULL DEFAULT 0,
    [sort] int NOT NULL DEFAULT 0,
    [popiscz] nvarchar(max) NOT NULL DEFAULT N'',
    [popisen] nvarchar(max) NOT NULL DEFAULT N'',
    [foto_umisteni] int NOT NULL DEFAULT 0,
    [fotoverze] int NOT NULL DEFAULT 0,
    [fotonazev] nvarchar(max) NOT NULL DEFAULT N'',
    [fotopripona] nvarchar(max) NOT NULL DEFAULT N''
)
GO

-- =============================================================================================
-- Sluzby (services)
-- =============================================================================================

-- Services list page texts: Sluzby-seznam.ascx.vb, row id 300.
CREATE TABLE [sluzby].[zaznam] (
    [id] int IDENTITY(1,1) NOT NULL PRIMARY KEY,
    [nadpiscz] nvarchar(max) NOT NULL DEFAULT N'',
    [nadpisen] nvarchar(max) NOT NULL DEFAULT N'',
    [textcz] nvarchar(max) NOT NULL DEFAULT N'',
    [texten] nvarchar(max) NOT NULL DEFAULT N''
)
GO

-- Services articles: Sluzby_Seznam, Sluzby_Upravit (INC-Sluzby_upravit.ascx.vb), Sluzby_odstranit.
-- Background photo in Sluzby\{id}\Pozadi\v{foto1verze}.
CREATE TABLE [sluzby].[list] (
    [id] int IDENTITY(1,1) NOT NULL PRIMARY KEY,
    [sort] int NOT NULL DEFAULT 0,
    [nadpiscz] nvarchar(max) NOT NULL DEFAULT N'',
    [nadpisen] nvarchar(max) NOT NULL DEFAULT N'',
    [textcz] nvarchar(max) NOT NULL DEFAULT N'',
    [texten] nvarchar(max) NOT NULL DEFAULT N'',
    [zobrazitcz] bit NOT NULL DEFAULT 0,
    [zobraziten] bit NOT NULL DEFAULT 0,
    [foto1verze] int NOT NULL DEFAULT 0,
    [foto1nazev] nvarchar(max) NOT NULL DEFAULT N'',
    [foto1pripona] nvarchar(max) NOT NULL DEFAULT N''
)
GO

-- =============================================================================================
-- O nas (about us)
-- =============================================================================================

-- About us list page texts: Onas_Seznam.ascx.vb, row id 400.
CREATE TABLE [o-nas].[zaznam] (
    [id] int IDENTITY(1,1) NOT NULL PRIMARY KEY,
    [nadpiscz] nvarchar(max) NOT NULL DEFAULT N'',
    [nadpisen] nvarchar(max) NOT NULL DEFAULT N'',
    [textcz] nvarchar(max) NOT NULL DEFAULT N'',
    [texten] nvarchar(max) NOT NULL DEFAULT N''
)
GO

-- About us articles with three photos: Onas_Seznam, Onas_Upravit, Onas_odstranit.
-- Photo n in O-nas\{id}\0n\v{fotonverze}; foto_umisteni1..3 are their positions (0..8).
CREATE TABLE [o-nas].[list] (
    [id] int IDENTITY(1,1) NOT NULL PRIMARY KEY,
    [sort] int NOT NULL DEFAULT 0,
    [nadpiscz] nvarchar(max) NOT NULL DEFAULT N'',
    [nadpisen] nvarchar(max) NOT NULL DEFAULT N'',
    [textcz] nvarchar(max) NOT NULL DEFAULT N'',
    [texten] nvarchar(max) NOT NULL DEFAULT N'',
    [zobrazitcz] bit NOT NULL DEFAULT 0,
    [zobraziten] bit NOT NULL DEFAULT 0,
    [foto_umisteni1] int NOT NULL DEFAULT 0,
    [foto_umisteni2] int NOT NULL DEFAULT 0,
    [foto_umisteni3] int NOT NULL DEFAULT 0,
    [foto1verze] int NOT NULL DEFAULT 0,
    [foto1nazev] nvarchar(max) NOT NULL DEFAULT N'',
    [foto1pripona] nvarchar(max) NOT NULL DEFAULT N'',
    [foto2verze] int NOT NULL DEFAULT 0,
    [foto2nazev] nvarchar(max) NOT NULL DEFAULT N'',
    [foto2pripona] nvarchar(max) NOT NULL DEFAULT N'',
    [foto3verze] int NOT NULL DEFAULT 0,
    [foto3nazev] nvarchar(max) NOT NULL DEFAULT N'',
    [foto3pripona] nvarchar(max) NOT NULL DEFAULT N''
)
GO

-- =============================================================================================
-- Kontakt (contact)
-- =============================================================================================

-- Contact page texts (three editor fields besides heading and text): Kontakt-zaznam.ascx.vb, row id 500.
CREATE TABLE [kontakt].[zaznam] (
    [id] int IDENTITY(1,1) NOT NULL PRIMARY KEY,
    [nadpiscz] nvarchar(max) NOT NULL DEFAULT N'',
    [nadpisen] nvarchar(max) NOT NULL DEFAULT N'',
    [textcz] nvarchar(max) NOT NULL DEFAULT N'',
    [texten] nvarchar(max) NOT NULL DEFAULT N'',
    [kancelar_brnocz] nvarchar(max) NOT NULL DEFAULT N'',
    [kancelar_brnoen] nvarchar(max) NOT NULL DEFAULT N'',
    [kancelar_nachodcz] nvarchar(max) NOT NULL DEFAULT N'',
    [kancelar_nachoden] nvarchar(max) NOT NULL DEFAULT N'',
    [fakturacni_udajecz] nvarchar(max) NOT NULL DEFAULT N'',
    [fakturacni_udajeen] nvarchar(max) NOT NULL DEFAULT N''
)
GO

-- People list: Lide_seznam, Lide_upravit (typ 0 = contact), Lide_nadpis_upravit (typ 1 = heading),
-- Lide_podnadpis_upravit (typ 2 = subheading, iszluty = yellow flag), Lide_odstranit.
-- Contact photo in Lide\{id}\v{foto1verze}.
CREATE TABLE [kontakt].[lide] (
    [id] int IDENTITY(1,1) NOT NULL PRIMARY KEY,
    [typ] int NOT NULL DEFAULT 0,
    [sort] int NOT NULL DEFAULT 0,
    [zobrazitcz] bit NOT NULL DEFAULT 0,
    [zobraziten] bit NOT NULL DEFAULT 0,
    [titul1cz] nvarchar(max) NOT NULL DEFAULT N'',
    [titul1en] nvarchar(max) NOT NULL DEFAULT N'',
    [jmenocz] nvarchar(max) NOT NULL DEFAULT N'',
    [jmenoen] nvarchar(max) NOT NULL DEFAULT N'',
    [titul2cz] nvarchar(max) NOT NULL DEFAULT N'',
    [titul2en] nvarchar(max) NOT NULL DEFAULT N'',
    [email] nvarchar(max) NOT NULL DEFAULT N'',
    [telefon] nvarchar(max) NOT NULL DEFAULT N'',
    [mobil] nvarchar(max) NOT NULL DEFAULT N'',
    [poznamkacz] nvarchar(max) NOT NULL DEFAULT N'',
    [poznamkaen] nvarchar(max) NOT NULL DEFAULT N'',
    [nadpiscz] nvarchar(max) NOT NULL DEFAULT N'',
    [nadpisen] nvarchar(max) NOT NULL DEFAULT N'',
    [podnadpiscz] nvarchar(max) NOT NULL DEFAULT N'',
    [podnadpisen] nvarchar(max) NOT NULL DEFAULT N'',
    [iszluty] bit NOT NULL DEFAULT 0,
    [foto1verze] int NOT NULL DEFAULT 0,
    [foto1nazev] nvarchar(max) NOT NULL DEFAULT N'',
    [foto1pripona] nvarchar(max) NOT NULL DEFAULT N''
)
GO

-- =============================================================================================
-- Nastaveni (settings), SEO addresses, messages
-- =============================================================================================

-- Site settings: Nastaveni.ascx.vb, row id 900.
CREATE TABLE [nastaveni].[zaznam] (
    [id] int IDENTITY(1,1) NOT NULL PRIMARY KEY,
    [email] nvarchar(max) NOT NULL DEFAULT N'',
    [titulekcz] nvarchar(max) NOT NULL DEFAULT N'',
    [tituleken] nvarchar(max) NOT NULL DEFAULT N'',
    [dodatekcz] nvarchar(max) NOT NULL DEFAULT N'',
    [dodateken] nvarchar(max) NOT NULL DEFAULT N'',
    [descriptioncz] nvarchar(max) NOT NULL DEFAULT N'',
    [descriptionen] nvarchar(max) NOT NULL DEFAULT N''
)
GO

-- SEO addresses: Links.vb (SaveLink/LoadLink, SaveLinkRocnik/LoadLinkRocnik), the delete pages,
-- ZenvoTix/GetUniqueURLAddress.vb (typ). The code keys rows by shortid, not id. One row per
-- (strankaid, zaznamid, rocnikid, lang): strankaid is the section's page id (100 home page and
-- news items, 200 references and categories, 300, 400, 500, 600 news list page), zaznamid the
-- record id (0 for the section page itself), rocnikid the reference category id (0 otherwise).
CREATE TABLE [nastaveni].[adresy] (
    [shortid] int IDENTITY(1,1) NOT NULL PRIMARY KEY,
    [strankaid] int NOT NULL DEFAULT 0,
    [zaznamid] int NOT NULL DEFAULT 0,
    [rocnikid] int NOT NULL DEFAULT 0,
    [typ] int NOT NULL DEFAULT 0,
    [lang] nvarchar(10) NOT NULL DEFAULT N'',
    [titulek] nvarchar(max) NOT NULL DEFAULT N'',
    [adresa] nvarchar(max) NOT NULL DEFAULT N'',
    [hornimenu] nvarchar(max) NOT NULL DEFAULT N'',
    [h1] nvarchar(max) NOT NULL DEFAULT N'',
    [description] nvarchar(max) NOT NULL DEFAULT N''
)
GO

-- Messages from the public site: ZenvoTix/page.Zpravy.vb. stav on typ <> 2 is the read flag
-- (0 new, 1 read; the page sets all to 1 after listing them); the typ = 2 row holds the count of
-- new orders in stav and their page in odkaz. datum (sort key, newest first) is DateTime.Ticks.
CREATE TABLE [nastaveni].[zpravy] (
    [id] int IDENTITY(1,1) NOT NULL PRIMARY KEY,
    [typ] int NOT NULL DEFAULT 0,
    [stav] int NOT NULL DEFAULT 0,
    [datum] bigint NOT NULL DEFAULT 0,
    [nadpis] nvarchar(max) NOT NULL DEFAULT N'',
    [popis] nvarchar(max) NOT NULL DEFAULT N'',
    [odkaz] nvarchar(max) NOT NULL DEFAULT N''
)
GO

-- =============================================================================================
-- Users
-- =============================================================================================

-- Users: Prihlasit.aspx.vb (login by username and password), ZenvoTix/page.Uzivatel.vb (list,
-- delete), GlobalPage_UzivatelNastaveni (edits name, username, password).
CREATE TABLE [users].[list] (
    [id] int IDENTITY(1,1) NOT NULL PRIMARY KEY,
    [name] nvarchar(200) NOT NULL DEFAULT N'',
    [username] nvarchar(100) NOT NULL DEFAULT N'',
    [password] nvarchar(100) NOT NULL DEFAULT N''
)
GO

-- =============================================================================================
-- Seed: the rows pages read by a fixed id, and the administrator.
-- =============================================================================================

SET IDENTITY_INSERT [uvodni-strana].[zaznam] ON
INSERT INTO [uvodni-strana].[zaznam] ([id]) VALUES (100)
SET IDENTITY_INSERT [uvodni-strana].[zaznam] OFF
GO

SET IDENTITY_INSERT [aktuality].[zaznam] ON
INSERT INTO [aktuality].[zaznam] ([id]) VALUES (1)
SET IDENTITY_INSERT [aktuality].[zaznam] OFF
GO

SET IDENTITY_INSERT [projekty].[zaznam] ON
INSERT INTO [projekty].[zaznam] ([id]) VALUES (200)
SET IDENTITY_INSERT [projekty].[zaznam] OFF
GO

SET IDENTITY_INSERT [sluzby].[zaznam] ON
INSERT INTO [sluzby].[zaznam] ([id]) VALUES (300)
SET IDENTITY_INSERT [sluzby].[zaznam] OFF
GO

SET IDENTITY_INSERT [o-nas].[zaznam] ON
INSERT INTO [o-nas].[zaznam] ([id]) VALUES (400)
SET IDENTITY_INSERT [o-nas].[zaznam] OFF
GO

SET IDENTITY_INSERT [kontakt].[zaznam] ON
INSERT INTO [kontakt].[zaznam] ([id]) VALUES (500)
SET IDENTITY_INSERT [kontakt].[zaznam] OFF
GO

SET IDENTITY_INSERT [nastaveni].[zaznam] ON
INSERT INTO [nastaveni].[zaznam] ([id]) VALUES (900)
SET IDENTITY_INSERT [nastaveni].[zaznam] OFF
GO

-- The name goes into the _UserRealName cookie, so it is kept ASCII. The password (README) is
-- stored as Docs._HashHesla makes it.
SET IDENTITY_INSERT [users].[list] ON
INSERT INTO [users].[list] ([id], [name], [username], [password]) VALUES (1, N'Administrator', N'admin', N'PBKDF2$xv3uPknruBrp4L/Kh12lXDwiqvOEm1LNk4mEKddG6B/nVuSy6ODdoiUEVNrd1T4h')
SET IDENTITY_INSERT [users].[list] OFF
GO

Imports System.Reflection
Imports System.Runtime.InteropServices

' OBECNÉ INFORMACE O SESTAVĚ
' řízení libovolné z následující skupiny atributů pozmění 
' libovolné informace které jsou přidruženy ke sestavě.

' Obecné informace o sestavě řídí
' následující soubor atributů. Pro dosažení požadované hodnoty
' je třeba zadat jiné hodnoty.

' Zadejte libovolné hodnoty pro atribut assembly
<Assembly: AssemblyTitle("")> 
<Assembly: AssemblyDescription("")> 
<Assembly: AssemblyCompany("")> 
<Assembly: AssemblyProduct("Admin")> 
<Assembly: AssemblyCopyright("Copyright ©  2011")> 
<Assembly: AssemblyTrademark("")> 

<Assembly: ComVisible(False)>

' Následující GUID je primárnímu ID této knihovny typů
<Assembly: Guid("abce4875-b168-457d-b2d8-ed95ef9e87f0")> 

' Informace o verzi sestavy jsou zadány následujícími čtyřmi
' hodnotami:
'
'      Hlavní verze
'      Vedlejší verze 
'      Revizní číslo
'      Číslo sestavení
'
' Všechny hodnoty můžete zadat nebo prostě nastavit výchozí nastavení čísla sestavení a revize
' v rozmezí dle použití * tak, jak je uvedeno níže:

<Assembly: AssemblyVersion("1.0.0.0")> 
<Assembly: AssemblyFileVersion("1.0.0.0")> 

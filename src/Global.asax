<%@ Application Inherits="Admin.Global_asax" %>

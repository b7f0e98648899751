<%@ Control AutoEventWireup="false" Inherits="Admin.Footer" %>

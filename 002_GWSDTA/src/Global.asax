<%@ Application Inherits="GWSDTA.Global" %>

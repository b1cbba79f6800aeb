<%@ Application Language="VB" Inherits="ASP.GlobalParam" %>

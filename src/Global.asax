<%@ Application Codebehind="Global.asax.vb" Inherits="SOLRIREX.MvcApplication" Language="VB" %>

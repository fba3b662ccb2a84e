<%@ Application Codebehind="Global.asax.vb" Inherits="UI.GBA2.Web.Global_asax" Language="vb" %>

<%@ Control Language="C#" AutoEventWireup="true" Inherits="NorbeRia.WCHeaderCertificado" %>
<div><%= NorbeRia.Globales.NombreEmpresa %></div>

<%@ Control Language="C#" AutoEventWireup="true" Inherits="NorbeRia.WCHeaderTimbrado" %>
<div><%= NorbeRia.Globales.NombreEmpresa %></div>

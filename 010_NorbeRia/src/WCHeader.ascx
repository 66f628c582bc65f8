<%@ Control Language="C#" AutoEventWireup="true" Inherits="NorbeRia.WCHeader" %>
<div><%= NorbeRia.Globales.NombreEmpresa %></div>

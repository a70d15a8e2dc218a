<%@ Application Language="C#" Inherits="PlataformaDocente.Inicio" %>

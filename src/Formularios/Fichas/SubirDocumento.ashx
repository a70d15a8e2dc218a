<%@ WebHandler Language="C#" Class="PlataformaDocente.SubirDocumento" %>

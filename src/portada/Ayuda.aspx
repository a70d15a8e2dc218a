<%@ Page Language="C#" AutoEventWireup="false" Inherits="PlataformaDocente.Ayuda" %>
<!DOCTYPE html>
<html lang="es">
<head id="head">
    <meta charset="utf-8" />
    <title>Plataforma Docente - Ayuda</title>
    <style>
        body { font-family: Arial, sans-serif; margin: 1em; }
        #divMenu { float: left; width: 30%; }
        #divAyuda { margin-left: 32%; }
        #divDetalleAyuda h3 { cursor: pointer; background: #eee; padding: 0.3em; margin: 0.2em 0; }
    </style>
    <script src="../Scripts/comun.js"></script>
    <script src="../Scripts/Ayuda.js"></script>
</head>
<body>
    <form id="formPrincipal">
        <div id="divEncabezado">
            <img id="imgPortada" alt="" />
            <h2>Ayuda</h2>
            <a href="home.aspx">Volver</a>
        </div>
        <div id="divMenu" runat="server"></div>
        <div id="divAyuda"></div>
        <input type="hidden" id="MensajeError" value="" />
        <input type="hidden" id="dependencia" value="" />
    </form>
</body>
</html>

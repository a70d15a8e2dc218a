<%@ Page Language="C#" AutoEventWireup="false" Inherits="PlataformaDocente.AplicacionesError" %>
<!DOCTYPE html>
<html lang="es">
<head id="Head">
    <meta charset="utf-8" />
    <title>Plataforma Docente - Error</title>
    <style>
        body { font-family: Arial, sans-serif; font-size: 10pt; background: #f2f2f2; }
        #contenedor { width: 420px; margin: 40px auto; background: #fff; padding: 20px; border: 1px solid #ccc; }
    </style>
</head>
<body>
    <form id="frmError">
        <div id="contenedor">
            <h2>Plataforma Docente</h2>
            <p>Ha ocurrido un error en la aplicación.</p>
            <p><a href="/inicio.aspx">Volver a la página de ingreso</a></p>
            <input type="hidden" id="rut_valido" />
            <span id="loginVersion"></span>
        </div>
    </form>
</body>
</html>

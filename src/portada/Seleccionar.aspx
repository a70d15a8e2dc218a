<%@ Page Language="C#" AutoEventWireup="false" Inherits="PlataformaDocente.Seleccionar" %>
<!DOCTYPE html>
<html lang="es">
<head id="head">
    <meta charset="utf-8" />
    <title>Plataforma Docente - Seleccionar docente</title>
    <style>
        body { font-family: Arial, sans-serif; font-size: 10pt; background: #f2f2f2; }
        #contenedor { width: 420px; margin: 40px auto; background: #fff; padding: 20px; border: 1px solid #ccc; }
    </style>
</head>
<body>
    <form id="formPrincipal">
        <div id="contenedor">
            <h2>Seleccionar docente</h2>
            <p>
                <label for="txtRut">RUT del docente (ej.: 12.345.678-5)</label><br />
                <input type="text" id="txtRut" />
                <button type="button" id="btnIngresar">Ingresar</button>
            </p>
            <input type="hidden" id="MensajeError" />
            <input type="hidden" id="pas" />
            <input type="hidden" id="primeraVez" />
            <input type="hidden" id="rut_valido" />
        </div>
    </form>
    <script src="../Scripts/comun.js"></script>
    <script src="../Scripts/Seleccionar.js"></script>
</body>
</html>

<%@ Page Language="C#" AutoEventWireup="false" Inherits="PlataformaDocente.AvancePortafolio" %>
<!DOCTYPE html>
<html lang="es">
<head>
    <meta charset="utf-8" />
    <title>Plataforma Docente - Avance Portafolio</title>
    <style>
        body { font-family: Arial, sans-serif; font-size: 10pt; margin: 1em; }
        #TablaAvancePF table { border-collapse: collapse; }
        #TablaAvancePF td { border: 1px solid #999; padding: 3px 6px; }
    </style>
</head>
<body>
    <form id="frmRegistry">
        <h2>Avance del Portafolio</h2>
        <p>
            <input type="button" id="btnGuardar" value="Guardar como HTML" />
            <input type="button" id="btnImprimir" value="Imprimir" />
            <input type="button" id="Mostrar_Avance_PDF_PF" runat="server" value="Descargar PDF" style="display:none" />
        </p>
        <div id="TablaAvancePF" runat="server"></div>
        <p>
            <input type="button" id="btnGuardar2" value="Guardar como HTML" />
            <input type="button" id="btnImprimir2" value="Imprimir" />
        </p>
        <input type="hidden" id="Rut_Docente" runat="server" />
    </form>
    <script src="../Scripts/comun.js"></script>
    <script src="../Scripts/avance.js"></script>
</body>
</html>

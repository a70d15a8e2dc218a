<%@ Page Language="C#" AutoEventWireup="false" Inherits="PlataformaDocente.AvanceAutoevaluacion" %>
<!DOCTYPE html>
<html lang="es">
<head>
    <meta charset="utf-8" />
    <title>Plataforma Docente - Avance Autoevaluación</title>
    <style>
        body { font-family: Arial, sans-serif; font-size: 10pt; margin: 1em; }
        .ResultadosTabla { border-collapse: collapse; }
        .ResultadosTabla td { border: 1px solid #999; padding: 3px 6px; }
        .tituloDominioAvanceAE, .tituloDominio_PregAvanceAE { background: #7FA3CF; text-align: center; }
        .td_IndicadoresIncompletosAvanceAE, .td_SinRespuestaAvanceAE { background: #953735; color: #fff; }
        .sinEvaluacionAvanceAE { padding: 1em; border: 1px solid #ccc; }
    </style>
</head>
<body>
    <form id="frmRegistry">
        <h2>Avance de la Autoevaluación</h2>
        <p>
            <input type="button" id="Button1" value="Guardar como HTML" />
            <input type="button" id="Button2" value="Imprimir" />
            <input type="button" id="Mostrar_Avance_PDF_AE" runat="server" value="Descargar PDF" style="display:none" />
        </p>
        <div id="TablaAvanceAE" runat="server"></div>
        <p>
            <input type="button" id="btnGuardar2" value="Guardar como HTML" />
            <input type="button" id="btnImprimir2" value="Imprimir" />
        </p>
        <input type="hidden" id="Rut_Docente" runat="server" />
        <input type="hidden" id="ano" />
    </form>
    <script src="../Scripts/comun.js"></script>
    <script src="../Scripts/avance.js"></script>
</body>
</html>

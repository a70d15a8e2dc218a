<%@ Page Language="C#" AutoEventWireup="false" Inherits="PlataformaDocente.Fichas" %>
<!DOCTYPE html>
<html lang="es">
<head>
    <meta charset="utf-8" />
    <title>Plataforma Docente - Fichas</title>
    <style>
        body { font-family: Arial, sans-serif; margin: 0; background: #f2f4f7; }
        .cabecera { background: #1f4e79; color: #fff; padding: 10px 16px; }
        .cabecera a { color: #fff; float: right; }
        .cabecera span { display: block; }
        .pestanas { padding: 8px 16px 0; }
        .pestanas button { padding: 6px 12px; border: 1px solid #1f4e79; background: #fff; cursor: pointer; }
        .pestanas button.activa { background: #1f4e79; color: #fff; }
        .alerta { margin: 8px 16px; padding: 8px; background: #fff3cd; border: 1px solid #e0c060; display: none; }
        #divApplication { margin: 8px 16px; }
        #divApplication iframe { width: 100%; height: 80vh; border: 1px solid #ccc; background: #fff; }
    </style>
    <script src="../../Scripts/comun.js"></script>
    <script src="../../Scripts/fichas.js"></script>
</head>
<body>
    <form id="form1" onsubmit="return false;">
        <div class="cabecera">
            <a href="../../portada/home.aspx">Volver al inicio</a>
            <span id="label_bienvenido" runat="server"></span>
            <span id="label_evidencia" runat="server"></span>
        </div>
        <div class="pestanas">
            <button type="button" id="AE">Autoevaluación</button>
            <button type="button" id="T1">Tarea 1</button>
            <button type="button" id="T2">Tarea 2</button>
            <button type="button" id="T3">Tarea 3</button>
            <button type="button" id="T4">Tarea 4</button>
            <button type="button" id="T5">Tarea 5</button>
        </div>
        <div id="Alerta_BO" class="alerta"></div>
        <div id="divApplication"></div>
        <input type="hidden" id="dependencia" runat="server" />
        <input type="hidden" id="tipo_ficha" runat="server" />
        <input type="hidden" id="Art_70" runat="server" />
        <input type="hidden" id="idEvaluacion" runat="server" />
        <input type="hidden" id="iTimeOut" runat="server" />
        <input type="hidden" id="fecha_alerta" />
        <input type="hidden" id="contenidoalerta" />
        <input type="hidden" id="datefinal" />
    </form>
</body>
</html>

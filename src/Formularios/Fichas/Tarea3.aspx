<%@ Page Language="C#" AutoEventWireup="false" Inherits="PlataformaDocente.Tarea3" %>
<!DOCTYPE html>
<html lang="es">
<head>
    <meta charset="utf-8" />
    <title>Tarea 3: Reflexión</title>
    <link rel="stylesheet" href="formularios.css" />
    <script src="../../Scripts/comun.js"></script>
    <script src="../../Scripts/formularios.js"></script>
</head>
<body>
    <form id="frmRegistry" onsubmit="return false;">
        <h2>Tarea 3: Reflexión</h2>
        <div id="mensaje" class="mensaje"></div>
        <button type="button" id="desempeno">Ver desempeño esperado</button>
        <img id="guardar1" runat="server" class="guardar" alt="Guardar" title="Guardar" src="../../Imagenes/Guardar.png" />
        <div id="divDetalle">
            <label for="rec_T3_CARACT_ALUMNOS">Características de los estudiantes</label>
            <textarea id="rec_T3_CARACT_ALUMNOS" runat="server"></textarea>
            <label for="rec_T3_CONTEX_ERROR">Contexto del error</label>
            <textarea id="rec_T3_CONTEX_ERROR" runat="server"></textarea>
            <label for="rec_T3_DESCRIP_ERROR">Descripción del error</label>
            <textarea id="rec_T3_DESCRIP_ERROR" runat="server"></textarea>
            <label for="rec_T3_RETRO_ERROR">Retroalimentación del error</label>
            <textarea id="rec_T3_RETRO_ERROR" runat="server"></textarea>
        </div>
        <div id="divDetalleTP">
            <label for="rec_T3_TP_CARACT_ALUMNOS">Características de los estudiantes</label>
            <textarea id="rec_T3_TP_CARACT_ALUMNOS" runat="server"></textarea>
            <label for="rec_T3_TP_CONTEX_ERROR">Contexto del error</label>
            <textarea id="rec_T3_TP_CONTEX_ERROR" runat="server"></textarea>
            <label for="rec_T3_TP_DESCRIP_ERROR">Descripción del error</label>
            <textarea id="rec_T3_TP_DESCRIP_ERROR" runat="server"></textarea>
            <label for="rec_T3_TP_RETRO_ERROR">Retroalimentación del error</label>
            <textarea id="rec_T3_TP_RETRO_ERROR" runat="server"></textarea>
        </div>
        <img id="guardar2" runat="server" class="guardar" alt="Guardar" title="Guardar" src="../../Imagenes/Guardar.png" />
        <input type="hidden" id="rec_ID_PERIODO" runat="server" />
        <input type="hidden" id="rec_RUT_DOCENTE" runat="server" />
        <input type="hidden" id="rec_ID_EVALUACION" runat="server" />
        <input type="hidden" id="boRegistryMode" runat="server" />
        <input type="hidden" id="ErrorMessage" runat="server" />
        <input type="hidden" id="MyRowstamp" runat="server" />
        <input type="hidden" id="rec_NOMBRE_TABLA" runat="server" value="T3" />
        <input type="hidden" id="rec_ID_TABLA" runat="server" />
        <input type="hidden" id="DesEsp" runat="server" />
        <input type="hidden" id="DesEspWidth" value="900" />
        <input type="hidden" id="DesEspHeight" value="240" />
        <input type="hidden" id="acceso" runat="server" />
        <input type="hidden" id="Cod_Nivel" runat="server" />
    </form>
</body>
</html>

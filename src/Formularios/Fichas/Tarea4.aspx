<%@ Page Language="C#" AutoEventWireup="false" Inherits="PlataformaDocente.Tarea4" %>
<!DOCTYPE html>
<html lang="es">
<head>
    <meta charset="utf-8" />
    <title>Tarea 4: Clase</title>
    <link rel="stylesheet" href="formularios.css" />
    <script src="../../Scripts/comun.js"></script>
    <script src="../../Scripts/formularios.js"></script>
</head>
<body>
    <form id="frmRegistry" runat="server" onsubmit="return false;">
        <h2>Tarea 4: Clase</h2>
        <div id="mensaje" class="mensaje"></div>
        <button type="button" id="desempeno">Ver desempeño esperado</button>
        <img id="guardar1" runat="server" class="guardar" alt="Guardar" title="Guardar" src="../../Imagenes/Guardar.png" />
        <div id="divDetalle">
            <table id="tb_T4_ASIGNATURA"><tr>
                <td><label for="rec_T4_ASIGNATURA_EAEMCN">Asignatura</label></td>
                <td><asp:DropDownList ID="rec_T4_ASIGNATURA_EAEMCN" runat="server"><asp:ListItem>Seleccione</asp:ListItem><asp:ListItem>Biología</asp:ListItem><asp:ListItem>Física</asp:ListItem><asp:ListItem>Química</asp:ListItem></asp:DropDownList></td>
            </tr></table>
            <label for="rec_T4_CURSO">Curso</label>
            <input type="text" id="rec_T4_CURSO" runat="server" />
            <label for="rec_T4_CANTIDAD">Cantidad de estudiantes</label>
            <input type="text" id="rec_T4_CANTIDAD" runat="server" />
            <label for="rec_T4_OB_CURRICULAR">Objetivo curricular</label>
            <textarea id="rec_T4_OB_CURRICULAR" runat="server"></textarea>
            <label for="rec_T4_OB_CLASE">Objetivo de la clase</label>
            <textarea id="rec_T4_OB_CLASE" runat="server"></textarea>
            <label for="rec_T4_SITUACION">Situación de aprendizaje</label>
            <textarea id="rec_T4_SITUACION" runat="server"></textarea>
            <div class="pregunta">Recursos de aprendizaje</div>
            <div id="TablaRecursos" data-material="REC"></div>
            <button type="button" class="agregar" data-material="REC" data-lista="TablaRecursos">Adjuntar archivo</button>
        </div>
        <div id="divDetalleTP">
            <label for="rec_T4_TP_CURSO">Curso</label>
            <input type="text" id="rec_T4_TP_CURSO" runat="server" />
            <label for="rec_T4_TP_CANTIDAD">Cantidad de estudiantes</label>
            <input type="text" id="rec_T4_TP_CANTIDAD" runat="server" />
            <label for="rec_T4_TP_MODULO">Módulo</label>
            <textarea id="rec_T4_TP_MODULO" runat="server"></textarea>
            <label for="rec_T4_TP_OB_CURRICULAR">Objetivo de aprendizaje</label>
            <textarea id="rec_T4_TP_OB_CURRICULAR" runat="server"></textarea>
            <label for="rec_T4_TP_APREN_ESP_TXT">Aprendizaje esperado</label>
            <textarea id="rec_T4_TP_APREN_ESP_TXT" runat="server"></textarea>
            <label for="rec_T4_TP_CRITE_CLASE">Criterios de evaluación</label>
            <textarea id="rec_T4_TP_CRITE_CLASE" runat="server"></textarea>
            <label for="rec_T4_TP_OB_CLASE">Objetivo de la clase</label>
            <textarea id="rec_T4_TP_OB_CLASE" runat="server"></textarea>
            <label for="rec_T4_TP_CONTEX_CLASE">Contexto de la clase</label>
            <textarea id="rec_T4_TP_CONTEX_CLASE" runat="server"></textarea>
            <label for="rec_T4_TP_SITUACION">Situación de aprendizaje</label>
            <textarea id="rec_T4_TP_SITUACION" runat="server"></textarea>
            <div class="pregunta">Recursos de aprendizaje</div>
            <div id="TablaRecursosTP" data-material="REC"></div>
            <button type="button" class="agregar" data-material="REC" data-lista="TablaRecursosTP">Adjuntar archivo</button>
        </div>
        <img id="guardar2" runat="server" class="guardar" alt="Guardar" title="Guardar" src="../../Imagenes/Guardar.png" />
        <input type="hidden" id="rec_ID_PERIODO" runat="server" />
        <input type="hidden" id="rec_RUT_DOCENTE" runat="server" />
        <input type="hidden" id="rec_ID_EVALUACION" runat="server" />
        <input type="hidden" id="boRegistryMode" runat="server" />
        <input type="hidden" id="ErrorMessage" runat="server" />
        <input type="hidden" id="MyRowstamp" runat="server" />
        <input type="hidden" id="Cod_Nivel" runat="server" />
        <input type="hidden" id="rec_NOMBRE_TABLA" runat="server" value="T4" />
        <input type="hidden" id="rec_ID_TABLA" runat="server" />
        <input type="hidden" id="rec_NOMBRE_CAMPO" />
        <input type="hidden" id="rec_ID_DOCUMENTO" />
        <input type="hidden" id="DesEsp" runat="server" />
        <input type="hidden" id="DesEspWidth" value="900" />
        <input type="hidden" id="DesEspHeight" value="240" />
        <input type="hidden" id="Cod_Subsector" runat="server" />
        <input type="hidden" id="acceso" runat="server" />
        <input type="hidden" id="Id_Aplicacion" value="294" />
    </form>
</body>
</html>

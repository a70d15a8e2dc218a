<%@ Page Language="C#" AutoEventWireup="false" Inherits="PlataformaDocente.Tarea1" %>
<!DOCTYPE html>
<html lang="es">
<head>
    <meta charset="utf-8" />
    <title>Tarea 1: Planificación</title>
    <link rel="stylesheet" href="formularios.css" />
    <script src="../../Scripts/comun.js"></script>
    <script src="../../Scripts/formularios.js"></script>
</head>
<body>
    <form id="frmRegistry" runat="server" onsubmit="return false;">
        <h2>Tarea 1: Planificación</h2>
        <div id="mensaje" class="mensaje"></div>
        <button type="button" id="desempeno">Ver desempeño esperado</button>
        <img id="guardar1" runat="server" class="guardar" alt="Guardar" title="Guardar" src="../../Imagenes/Guardar.png" />
        <div id="divDetalle">
            <table id="tb_T1_ASIGNATURA"><tr>
                <td><label for="rec_T1_ASIGNATURA_EAEMCN">Asignatura</label></td>
                <td><asp:DropDownList ID="rec_T1_ASIGNATURA_EAEMCN" runat="server"><asp:ListItem>Seleccione</asp:ListItem><asp:ListItem>Biología</asp:ListItem><asp:ListItem>Física</asp:ListItem><asp:ListItem>Química</asp:ListItem></asp:DropDownList></td>
            </tr></table>
            <label for="rec_T1_CURSO">Curso</label>
            <input type="text" id="rec_T1_CURSO" runat="server" />
            <label for="rec_T1_OBJ_CURR_TXT">Objetivos curriculares</label>
            <textarea id="rec_T1_OBJ_CURR_TXT" runat="server"></textarea>
            <fieldset>
                <legend>Clase 1</legend>
                <table class="clase"><tr>
                    <td><label for="rec_T1_1_FECHA">Fecha</label><input type="text" id="rec_T1_1_FECHA" runat="server" /></td>
                    <td><label for="rec_T1_1_DURACION">Duración</label><input type="text" id="rec_T1_1_DURACION" runat="server" /></td>
                </tr></table>
                <label for="rec_T1_1_OBJETIVOS">Objetivos de la clase</label>
                <textarea id="rec_T1_1_OBJETIVOS" runat="server"></textarea>
                <label for="rec_T1_1_DESCRIPCION">Descripción de las actividades</label>
                <textarea id="rec_T1_1_DESCRIPCION" runat="server"></textarea>
            </fieldset>
            <fieldset>
                <legend>Clase 2</legend>
                <table class="clase"><tr>
                    <td><label for="rec_T1_2_FECHA">Fecha</label><input type="text" id="rec_T1_2_FECHA" runat="server" /></td>
                    <td><label for="rec_T1_2_DURACION">Duración</label><input type="text" id="rec_T1_2_DURACION" runat="server" /></td>
                </tr></table>
                <label for="rec_T1_2_OBJETIVOS">Objetivos de la clase</label>
                <textarea id="rec_T1_2_OBJETIVOS" runat="server"></textarea>
                <label for="rec_T1_2_DESCRIPCION">Descripción de las actividades</label>
                <textarea id="rec_T1_2_DESCRIPCION" runat="server"></textarea>
            </fieldset>
            <fieldset>
                <legend>Clase 3</legend>
                <table class="clase"><tr>
                    <td><label for="rec_T1_3_FECHA">Fecha</label><input type="text" id="rec_T1_3_FECHA" runat="server" /></td>
                    <td><label for="rec_T1_3_DURACION">Duración</label><input type="text" id="rec_T1_3_DURACION" runat="server" /></td>
                </tr></table>
                <label for="rec_T1_3_OBJETIVOS">Objetivos de la clase</label>
                <textarea id="rec_T1_3_OBJETIVOS" runat="server"></textarea>
                <label for="rec_T1_3_DESCRIPCION">Descripción de las actividades</label>
                <textarea id="rec_T1_3_DESCRIPCION" runat="server"></textarea>
            </fieldset>
        </div>
        <div id="divDetalleTP">
            <label for="rec_T1_TP_CURSO">Curso</label>
            <input type="text" id="rec_T1_TP_CURSO" runat="server" />
            <label for="rec_T1_TP_MODULO">Módulo</label>
            <input type="text" id="rec_T1_TP_MODULO" runat="server" />
            <label for="rec_T1_TP_OBJ_APRE_TXT">Objetivos de aprendizaje</label>
            <textarea id="rec_T1_TP_OBJ_APRE_TXT" runat="server"></textarea>
            <label for="rec_T1_TP_APRE_ESP_TXT">Aprendizajes esperados</label>
            <textarea id="rec_T1_TP_APRE_ESP_TXT" runat="server"></textarea>
            <label for="rec_T1_TP_CRITE_ACTIV_TXT">Criterios de evaluación</label>
            <textarea id="rec_T1_TP_CRITE_ACTIV_TXT" runat="server"></textarea>
            <fieldset>
                <legend>Clase 1</legend>
                <table class="clase"><tr>
                    <td><label for="rec_T1_TP_1_FECHA">Fecha</label><input type="text" id="rec_T1_TP_1_FECHA" runat="server" /></td>
                    <td><label for="rec_T1_TP_1_DURACION">Duración</label><input type="text" id="rec_T1_TP_1_DURACION" runat="server" /></td>
                </tr></table>
                <label for="rec_T1_TP_1_OBJETIVOS">Objetivos de la clase</label>
                <textarea id="rec_T1_TP_1_OBJETIVOS" runat="server"></textarea>
                <label for="rec_T1_TP_1_DESCRIPCION">Descripción de las actividades</label>
                <textarea id="rec_T1_TP_1_DESCRIPCION" runat="server"></textarea>
            </fieldset>
            <fieldset>
                <legend>Clase 2</legend>
                <table class="clase"><tr>
                    <td><label for="rec_T1_TP_2_FECHA">Fecha</label><input type="text" id="rec_T1_TP_2_FECHA" runat="server" /></td>
                    <td><label for="rec_T1_TP_2_DURACION">Duración</label><input type="text" id="rec_T1_TP_2_DURACION" runat="server" /></td>
                </tr></table>
                <label for="rec_T1_TP_2_OBJETIVOS">Objetivos de la clase</label>
                <textarea id="rec_T1_TP_2_OBJETIVOS" runat="server"></textarea>
                <label for="rec_T1_TP_2_DESCRIPCION">Descripción de las actividades</label>
                <textarea id="rec_T1_TP_2_DESCRIPCION" runat="server"></textarea>
            </fieldset>
            <fieldset>
                <legend>Clase 3</legend>
                <table class="clase"><tr>
                    <td><label for="rec_T1_TP_3_FECHA">Fecha</label><input type="text" id="rec_T1_TP_3_FECHA" runat="server" /></td>
                    <td><label for="rec_T1_TP_3_DURACION">Duración</label><input type="text" id="rec_T1_TP_3_DURACION" runat="server" /></td>
                </tr></table>
                <label for="rec_T1_TP_3_OBJETIVOS">Objetivos de la clase</label>
                <textarea id="rec_T1_TP_3_OBJETIVOS" runat="server"></textarea>
                <label for="rec_T1_TP_3_DESCRIPCION">Descripción de las actividades</label>
                <textarea id="rec_T1_TP_3_DESCRIPCION" runat="server"></textarea>
            </fieldset>
        </div>
        <img id="guardar2" runat="server" class="guardar" alt="Guardar" title="Guardar" src="../../Imagenes/Guardar.png" />
        <input type="hidden" id="rec_ID_PERIODO" runat="server" />
        <input type="hidden" id="rec_RUT_DOCENTE" runat="server" />
        <input type="hidden" id="rec_ID_EVALUACION" runat="server" />
        <input type="hidden" id="boRegistryMode" runat="server" />
        <input type="hidden" id="ErrorMessage" runat="server" />
        <input type="hidden" id="MyRowstamp" runat="server" />
        <input type="hidden" id="DesEsp" runat="server" />
        <input type="hidden" id="DesEspWidth" value="900" />
        <input type="hidden" id="DesEspHeight" value="240" />
        <input type="hidden" id="rec_NOMBRE_TABLA" runat="server" value="T1" />
        <input type="hidden" id="rec_ID_TABLA" runat="server" />
        <input type="hidden" id="acceso" runat="server" />
        <input type="hidden" id="Cod_Subsector" runat="server" />
        <input type="hidden" id="Cod_Nivel" runat="server" />
    </form>
</body>
</html>

<%@ Page Language="C#" AutoEventWireup="false" Inherits="PlataformaDocente.Tarea5" %>
<!DOCTYPE html>
<html lang="es">
<head>
    <meta charset="utf-8" />
    <title>Tarea 5: Gestión de la formación en aula</title>
    <link rel="stylesheet" href="formularios.css" />
    <script src="../../Scripts/comun.js"></script>
    <script src="../../Scripts/formularios.js"></script>
</head>
<body>
    <form id="frmRegistry" onsubmit="return false;">
        <h2>Tarea 5: Gestión de la formación en aula</h2>
        <div id="mensaje" class="mensaje"></div>
        <button type="button" id="desempeno">Ver desempeño esperado</button>
        <img id="guardar1" runat="server" class="guardar" alt="Guardar" title="Guardar" src="../../Imagenes/Guardar.png" />
        <div id="divDetalle">
            <table id="T5_TABLA_OPCION" runat="server">
                <tr><td class="pregunta">¿Presenta el Módulo 3?</td></tr>
                <tr><td>
                    <input type="radio" id="rec_T5_M3_OPCION1" runat="server" name="op_T5_M3_OPCION" value="Opcion1" /> Sí
                    <input type="radio" id="rec_T5_M3_OPCION2" runat="server" name="op_T5_M3_OPCION" value="Opcion2" /> No
                </td></tr>
            </table>
            <div id="divTextosT5">
                <label for="rec_T5_TC_GENERAL">Descripción general</label>
                <textarea id="rec_T5_TC_GENERAL" runat="server"></textarea>
                <label for="rec_T5_TC_MOTIVACION">Motivación</label>
                <textarea id="rec_T5_TC_MOTIVACION" runat="server"></textarea>
                <label for="rec_T5_TC_EXPERIENCIA">Experiencia</label>
                <textarea id="rec_T5_TC_EXPERIENCIA" runat="server"></textarea>
                <div class="pregunta">Archivos adjuntos</div>
                <div id="T5_TC_TABLA" data-material="TC"></div>
                <button type="button" class="agregar" data-material="TC" data-lista="T5_TC_TABLA">Adjuntar archivo</button>
                <label for="rec_T5_TC_BALANCE">Balance</label>
                <textarea id="rec_T5_TC_BALANCE" runat="server"></textarea>
            </div>
        </div>
        <img id="guardar2" runat="server" class="guardar" alt="Guardar" title="Guardar" src="../../Imagenes/Guardar.png" />
        <input type="hidden" id="rec_ID_PERIODO" runat="server" />
        <input type="hidden" id="rec_RUT_DOCENTE" runat="server" />
        <input type="hidden" id="rec_ID_EVALUACION" runat="server" />
        <input type="hidden" id="boRegistryMode" runat="server" />
        <input type="hidden" id="ErrorMessage" runat="server" />
        <input type="hidden" id="MyRowstamp" runat="server" />
        <input type="hidden" id="rec_NOMBRE_TABLA" runat="server" value="T5" />
        <input type="hidden" id="ID_T5" runat="server" />
        <input type="hidden" id="rec_ID_TABLA" runat="server" />
        <input type="hidden" id="rec_NOMBRE_CAMPO" />
        <input type="hidden" id="rec_ID_DOCUMENTO" />
        <input type="hidden" id="DesEsp" runat="server" />
        <input type="hidden" id="DesEspWidth" value="900" />
        <input type="hidden" id="DesEspHeight" value="240" />
        <input type="hidden" id="Cod_Subsector" />
        <input type="hidden" id="acceso" runat="server" />
        <input type="hidden" id="Id_Aplicacion" value="295" />
        <input type="hidden" id="Cod_Nivel" />
    </form>
</body>
</html>

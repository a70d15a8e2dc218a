<%@ Page Language="C#" AutoEventWireup="false" Inherits="PlataformaDocente.Tarea2" %>
<!DOCTYPE html>
<html lang="es">
<head>
    <meta charset="utf-8" />
    <title>Tarea 2: Evaluación</title>
    <link rel="stylesheet" href="formularios.css" />
    <script src="../../Scripts/comun.js"></script>
    <script src="../../Scripts/formularios.js"></script>
</head>
<body>
    <form id="frmRegistry" onsubmit="return false;">
        <h2>Tarea 2: Evaluación</h2>
        <div id="mensaje" class="mensaje"></div>
        <button type="button" id="desempeno">Ver desempeño esperado</button>
        <img id="guardar1" runat="server" class="guardar" alt="Guardar" title="Guardar" src="../../Imagenes/Guardar.png" />
        <div id="divDetalle">
            <div class="pregunta">Tipo de evaluación</div>
            <input type="radio" id="rec_T2_TIPO_EVALUACION_OPCION1" runat="server" name="op_T2_TIPO_EVALUACION" value="OpcionA" /> Tipo A
            <input type="radio" id="rec_T2_TIPO_EVALUACION_OPCION2" runat="server" name="op_T2_TIPO_EVALUACION" value="OpcionB" /> Tipo B
            <div id="divPregA">
                <label for="rec_T2_OBJ_EVALUACION">a. Objetivo de la evaluación</label>
                <textarea id="rec_T2_OBJ_EVALUACION" runat="server"></textarea>
            </div>
            <div id="divPregB1">
                <label for="rec_T2_ACTIVIDAD_EVALUACION">b. Describa detalladamente la actividad de evaluación y transcriba todas las instrucciones que entregó a sus estudiantes, paso a paso.</label>
                <textarea id="rec_T2_ACTIVIDAD_EVALUACION" runat="server"></textarea>
            </div>
            <div id="divPregB2">
                <div class="pregunta">b. Archivos Adjuntos: Prueba o Guía</div>
                <div id="T2_PRUEBA_GUIA_TABLA" data-material="GPE"></div>
                <button type="button" class="agregar" data-material="GPE" data-lista="T2_PRUEBA_GUIA_TABLA">Adjuntar archivo</button>
            </div>
            <div id="divPregC1">
                <div class="pregunta">Archivos Adjuntos: Adjunte la lista, escala o rúbrica</div>
                <div id="T2A_PAUTA_TABLA" data-material="PAUA"></div>
                <button type="button" class="agregar" data-material="PAUA" data-lista="T2A_PAUTA_TABLA">Adjuntar archivo</button>
            </div>
            <div id="divPregC2">
                <div class="pregunta">c. Archivos Adjuntos: Pauta de Corrección</div>
                <div id="T2B_PAUTA_TABLA" data-material="PAUB"></div>
                <button type="button" class="agregar" data-material="PAUB" data-lista="T2B_PAUTA_TABLA">Adjuntar archivo</button>
            </div>
            <div id="divPregD1">
                <label for="rec_T2_INSTRUCCION">d. Si considera necesario dar cuenta de alguna aclaración o instrucción que entregó durante esta evaluación, escríbala.</label>
                <textarea id="rec_T2_INSTRUCCION" runat="server"></textarea>
            </div>
            <div id="divPregD">
                <label for="rec_T2_ANALISIS_RESULT">Análisis de los resultados</label>
                <textarea id="rec_T2_ANALISIS_RESULT" runat="server"></textarea>
                <label for="rec_T2_DESAF_ESTRATEG">Desafíos y estrategias</label>
                <textarea id="rec_T2_DESAF_ESTRATEG" runat="server"></textarea>
            </div>
        </div>
        <div id="divDetalleTP">
            <div class="pregunta">Tipo de evaluación</div>
            <input type="radio" id="rec_T2_TP_TIPO_EVALUACION_OPCION1" runat="server" name="op_T2_TP_TIPO_EVALUACION" value="OpcionA" /> Tipo A
            <input type="radio" id="rec_T2_TP_TIPO_EVALUACION_OPCION2" runat="server" name="op_T2_TP_TIPO_EVALUACION" value="OpcionB" /> Tipo B
            <div id="divPregATP">
                <label for="rec_T2_TP_OBJ_EVALUACION">a. Objetivo de la evaluación</label>
                <textarea id="rec_T2_TP_OBJ_EVALUACION" runat="server"></textarea>
            </div>
            <div id="divPregB1TP">
                <label for="rec_T2_TP_ACTIVIDAD_EVALUACION">b. Describa detalladamente la actividad de evaluación y transcriba todas las instrucciones que entregó a sus estudiantes, paso a paso.</label>
                <textarea id="rec_T2_TP_ACTIVIDAD_EVALUACION" runat="server"></textarea>
            </div>
            <div id="divPregB2TP">
                <div class="pregunta">b. Archivos Adjuntos: Prueba o Guía</div>
                <div id="T2_TP_PRUEBA_GUIA_TABLA" data-material="GPE"></div>
                <button type="button" class="agregar" data-material="GPE" data-lista="T2_TP_PRUEBA_GUIA_TABLA">Adjuntar archivo</button>
            </div>
            <div id="divPregC1TP">
                <div class="pregunta">Archivos Adjuntos: Adjunte la lista, escala o rúbrica</div>
                <div id="T2A_TP_PAUTA_TABLA" data-material="PAUA"></div>
                <button type="button" class="agregar" data-material="PAUA" data-lista="T2A_TP_PAUTA_TABLA">Adjuntar archivo</button>
            </div>
            <div id="divPregC2TP">
                <div class="pregunta">c. Archivos Adjuntos: Pauta de Corrección</div>
                <div id="T2B_TP_PAUTA_TABLA" data-material="PAUB"></div>
                <button type="button" class="agregar" data-material="PAUB" data-lista="T2B_TP_PAUTA_TABLA">Adjuntar archivo</button>
            </div>
            <div id="divPregD1TP">
                <label for="rec_T2_TP_INSTRUCCION">d. Si considera necesario dar cuenta de alguna aclaración o instrucción que entregó durante esta evaluación, escríbala.</label>
                <textarea id="rec_T2_TP_INSTRUCCION" runat="server"></textarea>
            </div>
            <div id="divPregDTP">
                <label for="rec_T2_TP_ANALISIS_RESULT">Análisis de los resultados</label>
                <textarea id="rec_T2_TP_ANALISIS_RESULT" runat="server"></textarea>
                <label for="rec_T2_TP_DESAF_ESTRATEG">Desafíos y estrategias</label>
                <textarea id="rec_T2_TP_DESAF_ESTRATEG" runat="server"></textarea>
            </div>
        </div>
        <img id="guardar2" runat="server" class="guardar" alt="Guardar" title="Guardar" src="../../Imagenes/Guardar.png" />
        <input type="hidden" id="rec_ID_PERIODO" runat="server" />
        <input type="hidden" id="rec_RUT_DOCENTE" runat="server" />
        <input type="hidden" id="rec_ID_EVALUACION" runat="server" />
        <input type="hidden" id="boRegistryMode" runat="server" />
        <input type="hidden" id="ErrorMessage" runat="server" />
        <input type="hidden" id="MyRowstamp" runat="server" />
        <input type="hidden" id="rec_NOMBRE_TABLA" runat="server" value="T2" />
        <input type="hidden" id="rec_NOMBRE_CAMPO" />
        <input type="hidden" id="rec_ID_TABLA" runat="server" />
        <input type="hidden" id="rec_ID_DOCUMENTO" />
        <input type="hidden" id="DesEsp" runat="server" />
        <input type="hidden" id="DesEspWidth" value="900" />
        <input type="hidden" id="DesEspHeight" value="240" />
        <input type="hidden" id="acceso" runat="server" />
        <input type="hidden" id="Id_Aplicacion" value="292" />
        <input type="hidden" id="Cod_Nivel" runat="server" />
    </form>
</body>
</html>

<%@ Page Language="C#" AutoEventWireup="false" Inherits="PlataformaDocente.Autoevaluacion" %>
<!DOCTYPE html>
<html lang="es">
<head>
    <meta charset="utf-8" />
    <title>Autoevaluación</title>
    <link rel="stylesheet" href="formularios.css" />
    <script src="../../Scripts/comun.js"></script>
    <script src="../../Scripts/formularios.js"></script>
</head>
<body>
    <form id="frmRegistry" onsubmit="return false;">
        <h2>Autoevaluación</h2>
        <div id="mensaje" class="mensaje"></div>
        <img id="guardar1" runat="server" class="guardar" alt="Guardar" title="Guardar" src="../../Imagenes/Guardar.png" />
        <div id="divDetalle">
            <fieldset>
                <legend>Pregunta 1</legend>
                <table class="clase">
                    <tr><td></td><td>Nunca</td><td>A veces</td><td>Frecuentemente</td><td>Siempre</td></tr>
                    <tr><td>Indicador 1</td><td><input type="radio" id="rec_AE_P1_1_1" name="rec_AE_P1_1" value="1" /></td><td><input type="radio" id="rec_AE_P1_1_2" name="rec_AE_P1_1" value="2" /></td><td><input type="radio" id="rec_AE_P1_1_3" name="rec_AE_P1_1" value="3" /></td><td><input type="radio" id="rec_AE_P1_1_4" name="rec_AE_P1_1" value="4" /></td></tr>
                    <tr><td>Indicador 2</td><td><input type="radio" id="rec_AE_P1_2_1" name="rec_AE_P1_2" value="1" /></td><td><input type="radio" id="rec_AE_P1_2_2" name="rec_AE_P1_2" value="2" /></td><td><input type="radio" id="rec_AE_P1_2_3" name="rec_AE_P1_2" value="3" /></td><td><input type="radio" id="rec_AE_P1_2_4" name="rec_AE_P1_2" value="4" /></td></tr>
                    <tr><td>Indicador 3</td><td><input type="radio" id="rec_AE_P1_3_1" name="rec_AE_P1_3" value="1" /></td><td><input type="radio" id="rec_AE_P1_3_2" name="rec_AE_P1_3" value="2" /></td><td><input type="radio" id="rec_AE_P1_3_3" name="rec_AE_P1_3" value="3" /></td><td><input type="radio" id="rec_AE_P1_3_4" name="rec_AE_P1_3" value="4" /></td></tr>
                    <tr><td>Indicador 4</td><td><input type="radio" id="rec_AE_P1_4_1" name="rec_AE_P1_4" value="1" /></td><td><input type="radio" id="rec_AE_P1_4_2" name="rec_AE_P1_4" value="2" /></td><td><input type="radio" id="rec_AE_P1_4_3" name="rec_AE_P1_4" value="3" /></td><td><input type="radio" id="rec_AE_P1_4_4" name="rec_AE_P1_4" value="4" /></td></tr>
                </table>
                <label for="rec_AE_P1">Nivel de desempeño</label>
                <select id="rec_AE_P1"><option value="">Seleccione</option><option value="I">Insatisfactorio</option><option value="B">Básico</option><option value="C">Competente</option><option value="D">Destacado</option></select>
            </fieldset>
            <fieldset>
                <legend>Pregunta 2</legend>
                <table class="clase">
                    <tr><td></td><td>Nunca</td><td>A veces</td><td>Frecuentemente</td><td>Siempre</td></tr>
                    <tr><td>Indicador 1</td><td><input type="radio" id="rec_AE_P2_1_1" name="rec_AE_P2_1" value="1" /></td><td><input type="radio" id="rec_AE_P2_1_2" name="rec_AE_P2_1" value="2" /></td><td><input type="radio" id="rec_AE_P2_1_3" name="rec_AE_P2_1" value="3" /></td><td><input type="radio" id="rec_AE_P2_1_4" name="rec_AE_P2_1" value="4" /></td></tr>
                    <tr><td>Indicador 2</td><td><input type="radio" id="rec_AE_P2_2_1" name="rec_AE_P2_2" value="1" /></td><td><input type="radio" id="rec_AE_P2_2_2" name="rec_AE_P2_2" value="2" /></td><td><input type="radio" id="rec_AE_P2_2_3" name="rec_AE_P2_2" value="3" /></td><td><input type="radio" id="rec_AE_P2_2_4" name="rec_AE_P2_2" value="4" /></td></tr>
                    <tr><td>Indicador 3</td><td><input type="radio" id="rec_AE_P2_3_1" name="rec_AE_P2_3" value="1" /></td><td><input type="radio" id="rec_AE_P2_3_2" name="rec_AE_P2_3" value="2" /></td><td><input type="radio" id="rec_AE_P2_3_3" name="rec_AE_P2_3" value="3" /></td><td><input type="radio" id="rec_AE_P2_3_4" name="rec_AE_P2_3" value="4" /></td></tr>
                    <tr><td>Indicador 4</td><td><input type="radio" id="rec_AE_P2_4_1" name="rec_AE_P2_4" value="1" /></td><td><input type="radio" id="rec_AE_P2_4_2" name="rec_AE_P2_4" value="2" /></td><td><input type="radio" id="rec_AE_P2_4_3" name="rec_AE_P2_4" value="3" /></td><td><input type="radio" id="rec_AE_P2_4_4" name="rec_AE_P2_4" value="4" /></td></tr>
                </table>
                <label for="rec_AE_P2">Nivel de desempeño</label>
                <select id="rec_AE_P2"><option value="">Seleccione</option><option value="I">Insatisfactorio</option><option value="B">Básico</option><option value="C">Competente</option><option value="D">Destacado</option></select>
            </fieldset>
            <fieldset>
                <legend>Pregunta 3</legend>
                <table class="clase">
                    <tr><td></td><td>Nunca</td><td>A veces</td><td>Frecuentemente</td><td>Siempre</td></tr>
                    <tr><td>Indicador 1</td><td><input type="radio" id="rec_AE_P3_1_1" name="rec_AE_P3_1" value="1" /></td><td><input type="radio" id="rec_AE_P3_1_2" name="rec_AE_P3_1" value="2" /></td><td><input type="radio" id="rec_AE_P3_1_3" name="rec_AE_P3_1" value="3" /></td><td><input type="radio" id="rec_AE_P3_1_4" name="rec_AE_P3_1" value="4" /></td></tr>
                    <tr><td>Indicador 2</td><td><input type="radio" id="rec_AE_P3_2_1" name="rec_AE_P3_2" value="1" /></td><td><input type="radio" id="rec_AE_P3_2_2" name="rec_AE_P3_2" value="2" /></td><td><input type="radio" id="rec_AE_P3_2_3" name="rec_AE_P3_2" value="3" /></td><td><input type="radio" id="rec_AE_P3_2_4" name="rec_AE_P3_2" value="4" /></td></tr>
                    <tr><td>Indicador 3</td><td><input type="radio" id="rec_AE_P3_3_1" name="rec_AE_P3_3" value="1" /></td><td><input type="radio" id="rec_AE_P3_3_2" name="rec_AE_P3_3" value="2" /></td><td><input type="radio" id="rec_AE_P3_3_3" name="rec_AE_P3_3" value="3" /></td><td><input type="radio" id="rec_AE_P3_3_4" name="rec_AE_P3_3" value="4" /></td></tr>
                    <tr><td>Indicador 4</td><td><input type="radio" id="rec_AE_P3_4_1" name="rec_AE_P3_4" value="1" /></td><td><input type="radio" id="rec_AE_P3_4_2" name="rec_AE_P3_4" value="2" /></td><td><input type="radio" id="rec_AE_P3_4_3" name="rec_AE_P3_4" value="3" /></td><td><input type="radio" id="rec_AE_P3_4_4" name="rec_AE_P3_4" value="4" /></td></tr>
                </table>
                <label for="rec_AE_P3">Nivel de desempeño</label>
                <select id="rec_AE_P3"><option value="">Seleccione</option><option value="I">Insatisfactorio</option><option value="B">Básico</option><option value="C">Competente</option><option value="D">Destacado</option></select>
            </fieldset>
            <fieldset>
                <legend>Pregunta 4</legend>
                <table class="clase">
                    <tr><td></td><td>Nunca</td><td>A veces</td><td>Frecuentemente</td><td>Siempre</td></tr>
                    <tr><td>Indicador 1</td><td><input type="radio" id="rec_AE_P4_1_1" name="rec_AE_P4_1" value="1" /></td><td><input type="radio" id="rec_AE_P4_1_2" name="rec_AE_P4_1" value="2" /></td><td><input type="radio" id="rec_AE_P4_1_3" name="rec_AE_P4_1" value="3" /></td><td><input type="radio" id="rec_AE_P4_1_4" name="rec_AE_P4_1" value="4" /></td></tr>
                    <tr><td>Indicador 2</td><td><input type="radio" id="rec_AE_P4_2_1" name="rec_AE_P4_2" value="1" /></td><td><input type="radio" id="rec_AE_P4_2_2" name="rec_AE_P4_2" value="2" /></td><td><input type="radio" id="rec_AE_P4_2_3" name="rec_AE_P4_2" value="3" /></td><td><input type="radio" id="rec_AE_P4_2_4" name="rec_AE_P4_2" value="4" /></td></tr>
                    <tr><td>Indicador 3</td><td><input type="radio" id="rec_AE_P4_3_1" name="rec_AE_P4_3" value="1" /></td><td><input type="radio" id="rec_AE_P4_3_2" name="rec_AE_P4_3" value="2" /></td><td><input type="radio" id="rec_AE_P4_3_3" name="rec_AE_P4_3" value="3" /></td><td><input type="radio" id="rec_AE_P4_3_4" name="rec_AE_P4_3" value="4" /></td></tr>
                    <tr><td>Indicador 4</td><td><input type="radio" id="rec_AE_P4_4_1" name="rec_AE_P4_4" value="1" /></td><td><input type="radio" id="rec_AE_P4_4_2" name="rec_AE_P4_4" value="2" /></td><td><input type="radio" id="rec_AE_P4_4_3" name="rec_AE_P4_4" value="3" /></td><td><input type="radio" id="rec_AE_P4_4_4" name="rec_AE_P4_4" value="4" /></td></tr>
                </table>
                <label for="rec_AE_P4">Nivel de desempeño</label>
                <select id="rec_AE_P4"><option value="">Seleccione</option><option value="I">Insatisfactorio</option><option value="B">Básico</option><option value="C">Competente</option><option value="D">Destacado</option></select>
            </fieldset>
            <fieldset>
                <legend>Pregunta 5</legend>
                <table class="clase">
                    <tr><td></td><td>Nunca</td><td>A veces</td><td>Frecuentemente</td><td>Siempre</td></tr>
                    <tr><td>Indicador 1</td><td><input type="radio" id="rec_AE_P5_1_1" name="rec_AE_P5_1" value="1" /></td><td><input type="radio" id="rec_AE_P5_1_2" name="rec_AE_P5_1" value="2" /></td><td><input type="radio" id="rec_AE_P5_1_3" name="rec_AE_P5_1" value="3" /></td><td><input type="radio" id="rec_AE_P5_1_4" name="rec_AE_P5_1" value="4" /></td></tr>
                    <tr><td>Indicador 2</td><td><input type="radio" id="rec_AE_P5_2_1" name="rec_AE_P5_2" value="1" /></td><td><input type="radio" id="rec_AE_P5_2_2" name="rec_AE_P5_2" value="2" /></td><td><input type="radio" id="rec_AE_P5_2_3" name="rec_AE_P5_2" value="3" /></td><td><input type="radio" id="rec_AE_P5_2_4" name="rec_AE_P5_2" value="4" /></td></tr>
                    <tr><td>Indicador 3</td><td><input type="radio" id="rec_AE_P5_3_1" name="rec_AE_P5_3" value="1" /></td><td><input type="radio" id="rec_AE_P5_3_2" name="rec_AE_P5_3" value="2" /></td><td><input type="radio" id="rec_AE_P5_3_3" name="rec_AE_P5_3" value="3" /></td><td><input type="radio" id="rec_AE_P5_3_4" name="rec_AE_P5_3" value="4" /></td></tr>
                    <tr><td>Indicador 4</td><td><input type="radio" id="rec_AE_P5_4_1" name="rec_AE_P5_4" value="1" /></td><td><input type="radio" id="rec_AE_P5_4_2" name="rec_AE_P5_4" value="2" /></td><td><input type="radio" id="rec_AE_P5_4_3" name="rec_AE_P5_4" value="3" /></td><td><input type="radio" id="rec_AE_P5_4_4" name="rec_AE_P5_4" value="4" /></td></tr>
                </table>
                <label for="rec_AE_P5">Nivel de desempeño</label>
                <select id="rec_AE_P5"><option value="">Seleccione</option><option value="I">Insatisfactorio</option><option value="B">Básico</option><option value="C">Competente</option><option value="D">Destacado</option></select>
            </fieldset>
            <fieldset>
                <legend>Pregunta 6</legend>
                <table class="clase">
                    <tr><td></td><td>Nunca</td><td>A veces</td><td>Frecuentemente</td><td>Siempre</td></tr>
                    <tr><td>Indicador 1</td><td><input type="radio" id="rec_AE_P6_1_1" name="rec_AE_P6_1" value="1" /></td><td><input type="radio" id="rec_AE_P6_1_2" name="rec_AE_P6_1" value="2" /></td><td><input type="radio" id="rec_AE_P6_1_3" name="rec_AE_P6_1" value="3" /></td><td><input type="radio" id="rec_AE_P6_1_4" name="rec_AE_P6_1" value="4" /></td></tr>
                    <tr><td>Indicador 2</td><td><input type="radio" id="rec_AE_P6_2_1" name="rec_AE_P6_2" value="1" /></td><td><input type="radio" id="rec_AE_P6_2_2" name="rec_AE_P6_2" value="2" /></td><td><input type="radio" id="rec_AE_P6_2_3" name="rec_AE_P6_2" value="3" /></td><td><input type="radio" id="rec_AE_P6_2_4" name="rec_AE_P6_2" value="4" /></td></tr>
                    <tr><td>Indicador 3</td><td><input type="radio" id="rec_AE_P6_3_1" name="rec_AE_P6_3" value="1" /></td><td><input type="radio" id="rec_AE_P6_3_2" name="rec_AE_P6_3" value="2" /></td><td><input type="radio" id="rec_AE_P6_3_3" name="rec_AE_P6_3" value="3" /></td><td><input type="radio" id="rec_AE_P6_3_4" name="rec_AE_P6_3" value="4" /></td></tr>
                    <tr><td>Indicador 4</td><td><input type="radio" id="rec_AE_P6_4_1" name="rec_AE_P6_4" value="1" /></td><td><input type="radio" id="rec_AE_P6_4_2" name="rec_AE_P6_4" value="2" /></td><td><input type="radio" id="rec_AE_P6_4_3" name="rec_AE_P6_4" value="3" /></td><td><input type="radio" id="rec_AE_P6_4_4" name="rec_AE_P6_4" value="4" /></td></tr>
                </table>
                <label for="rec_AE_P6">Nivel de desempeño</label>
                <select id="rec_AE_P6"><option value="">Seleccione</option><option value="I">Insatisfactorio</option><option value="B">Básico</option><option value="C">Competente</option><option value="D">Destacado</option></select>
            </fieldset>
            <fieldset>
                <legend>Pregunta 7</legend>
                <table class="clase">
                    <tr><td></td><td>Nunca</td><td>A veces</td><td>Frecuentemente</td><td>Siempre</td></tr>
                    <tr><td>Indicador 1</td><td><input type="radio" id="rec_AE_P7_1_1" name="rec_AE_P7_1" value="1" /></td><td><input type="radio" id="rec_AE_P7_1_2" name="rec_AE_P7_1" value="2" /></td><td><input type="radio" id="rec_AE_P7_1_3" name="rec_AE_P7_1" value="3" /></td><td><input type="radio" id="rec_AE_P7_1_4" name="rec_AE_P7_1" value="4" /></td></tr>
                    <tr><td>Indicador 2</td><td><input type="radio" id="rec_AE_P7_2_1" name="rec_AE_P7_2" value="1" /></td><td><input type="radio" id="rec_AE_P7_2_2" name="rec_AE_P7_2" value="2" /></td><td><input type="radio" id="rec_AE_P7_2_3" name="rec_AE_P7_2" value="3" /></td><td><input type="radio" id="rec_AE_P7_2_4" name="rec_AE_P7_2" value="4" /></td></tr>
                    <tr><td>Indicador 3</td><td><input type="radio" id="rec_AE_P7_3_1" name="rec_AE_P7_3" value="1" /></td><td><input type="radio" id="rec_AE_P7_3_2" name="rec_AE_P7_3" value="2" /></td><td><input type="radio" id="rec_AE_P7_3_3" name="rec_AE_P7_3" value="3" /></td><td><input type="radio" id="rec_AE_P7_3_4" name="rec_AE_P7_3" value="4" /></td></tr>
                    <tr><td>Indicador 4</td><td><input type="radio" id="rec_AE_P7_4_1" name="rec_AE_P7_4" value="1" /></td><td><input type="radio" id="rec_AE_P7_4_2" name="rec_AE_P7_4" value="2" /></td><td><input type="radio" id="rec_AE_P7_4_3" name="rec_AE_P7_4" value="3" /></td><td><input type="radio" id="rec_AE_P7_4_4" name="rec_AE_P7_4" value="4" /></td></tr>
                </table>
                <label for="rec_AE_P7">Nivel de desempeño</label>
                <select id="rec_AE_P7"><option value="">Seleccione</option><option value="I">Insatisfactorio</option><option value="B">Básico</option><option value="C">Competente</option><option value="D">Destacado</option></select>
            </fieldset>
            <fieldset>
                <legend>Pregunta 8</legend>
                <table class="clase">
                    <tr><td></td><td>Nunca</td><td>A veces</td><td>Frecuentemente</td><td>Siempre</td></tr>
                    <tr><td>Indicador 1</td><td><input type="radio" id="rec_AE_P8_1_1" name="rec_AE_P8_1" value="1" /></td><td><input type="radio" id="rec_AE_P8_1_2" name="rec_AE_P8_1" value="2" /></td><td><input type="radio" id="rec_AE_P8_1_3" name="rec_AE_P8_1" value="3" /></td><td><input type="radio" id="rec_AE_P8_1_4" name="rec_AE_P8_1" value="4" /></td></tr>
                    <tr><td>Indicador 2</td><td><input type="radio" id="rec_AE_P8_2_1" name="rec_AE_P8_2" value="1" /></td><td><input type="radio" id="rec_AE_P8_2_2" name="rec_AE_P8_2" value="2" /></td><td><input type="radio" id="rec_AE_P8_2_3" name="rec_AE_P8_2" value="3" /></td><td><input type="radio" id="rec_AE_P8_2_4" name="rec_AE_P8_2" value="4" /></td></tr>
                    <tr><td>Indicador 3</td><td><input type="radio" id="rec_AE_P8_3_1" name="rec_AE_P8_3" value="1" /></td><td><input type="radio" id="rec_AE_P8_3_2" name="rec_AE_P8_3" value="2" /></td><td><input type="radio" id="rec_AE_P8_3_3" name="rec_AE_P8_3" value="3" /></td><td><input type="radio" id="rec_AE_P8_3_4" name="rec_AE_P8_3" value="4" /></td></tr>
                    <tr><td>Indicador 4</td><td><input type="radio" id="rec_AE_P8_4_1" name="rec_AE_P8_4" value="1" /></td><td><input type="radio" id="rec_AE_P8_4_2" name="rec_AE_P8_4" value="2" /></td><td><input type="radio" id="rec_AE_P8_4_3" name="rec_AE_P8_4" value="3" /></td><td><input type="radio" id="rec_AE_P8_4_4" name="rec_AE_P8_4" value="4" /></td></tr>
                </table>
                <label for="rec_AE_P8">Nivel de desempeño</label>
                <select id="rec_AE_P8"><option value="">Seleccione</option><option value="I">Insatisfactorio</option><option value="B">Básico</option><option value="C">Competente</option><option value="D">Destacado</option></select>
            </fieldset>
            <fieldset>
                <legend>Pregunta 9</legend>
                <table class="clase">
                    <tr><td></td><td>Nunca</td><td>A veces</td><td>Frecuentemente</td><td>Siempre</td></tr>
                    <tr><td>Indicador 1</td><td><input type="radio" id="rec_AE_P9_1_1" name="rec_AE_P9_1" value="1" /></td><td><input type="radio" id="rec_AE_P9_1_2" name="rec_AE_P9_1" value="2" /></td><td><input type="radio" id="rec_AE_P9_1_3" name="rec_AE_P9_1" value="3" /></td><td><input type="radio" id="rec_AE_P9_1_4" name="rec_AE_P9_1" value="4" /></td></tr>
                    <tr><td>Indicador 2</td><td><input type="radio" id="rec_AE_P9_2_1" name="rec_AE_P9_2" value="1" /></td><td><input type="radio" id="rec_AE_P9_2_2" name="rec_AE_P9_2" value="2" /></td><td><input type="radio" id="rec_AE_P9_2_3" name="rec_AE_P9_2" value="3" /></td><td><input type="radio" id="rec_AE_P9_2_4" name="rec_AE_P9_2" value="4" /></td></tr>
                    <tr><td>Indicador 3</td><td><input type="radio" id="rec_AE_P9_3_1" name="rec_AE_P9_3" value="1" /></td><td><input type="radio" id="rec_AE_P9_3_2" name="rec_AE_P9_3" value="2" /></td><td><input type="radio" id="rec_AE_P9_3_3" name="rec_AE_P9_3" value="3" /></td><td><input type="radio" id="rec_AE_P9_3_4" name="rec_AE_P9_3" value="4" /></td></tr>
                    <tr><td>Indicador 4</td><td><input type="radio" id="rec_AE_P9_4_1" name="rec_AE_P9_4" value="1" /></td><td><input type="radio" id="rec_AE_P9_4_2" name="rec_AE_P9_4" value="2" /></td><td><input type="radio" id="rec_AE_P9_4_3" name="rec_AE_P9_4" value="3" /></td><td><input type="radio" id="rec_AE_P9_4_4" name="rec_AE_P9_4" value="4" /></td></tr>
                </table>
                <label for="rec_AE_P9">Nivel de desempeño</label>
                <select id="rec_AE_P9"><option value="">Seleccione</option><option value="I">Insatisfactorio</option><option value="B">Básico</option><option value="C">Competente</option><option value="D">Destacado</option></select>
            </fieldset>
            <fieldset>
                <legend>Pregunta 10</legend>
                <table class="clase">
                    <tr><td></td><td>Nunca</td><td>A veces</td><td>Frecuentemente</td><td>Siempre</td></tr>
                    <tr><td>Indicador 1</td><td><input type="radio" id="rec_AE_P10_1_1" name="rec_AE_P10_1" value="1" /></td><td><input type="radio" id="rec_AE_P10_1_2" name="rec_AE_P10_1" value="2" /></td><td><input type="radio" id="rec_AE_P10_1_3" name="rec_AE_P10_1" value="3" /></td><td><input type="radio" id="rec_AE_P10_1_4" name="rec_AE_P10_1" value="4" /></td></tr>
                    <tr><td>Indicador 2</td><td><input type="radio" id="rec_AE_P10_2_1" name="rec_AE_P10_2" value="1" /></td><td><input type="radio" id="rec_AE_P10_2_2" name="rec_AE_P10_2" value="2" /></td><td><input type="radio" id="rec_AE_P10_2_3" name="rec_AE_P10_2" value="3" /></td><td><input type="radio" id="rec_AE_P10_2_4" name="rec_AE_P10_2" value="4" /></td></tr>
                    <tr><td>Indicador 3</td><td><input type="radio" id="rec_AE_P10_3_1" name="rec_AE_P10_3" value="1" /></td><td><input type="radio" id="rec_AE_P10_3_2" name="rec_AE_P10_3" value="2" /></td><td><input type="radio" id="rec_AE_P10_3_3" name="rec_AE_P10_3" value="3" /></td><td><input type="radio" id="rec_AE_P10_3_4" name="rec_AE_P10_3" value="4" /></td></tr>
                    <tr><td>Indicador 4</td><td><input type="radio" id="rec_AE_P10_4_1" name="rec_AE_P10_4" value="1" /></td><td><input type="radio" id="rec_AE_P10_4_2" name="rec_AE_P10_4" value="2" /></td><td><input type="radio" id="rec_AE_P10_4_3" name="rec_AE_P10_4" value="3" /></td><td><input type="radio" id="rec_AE_P10_4_4" name="rec_AE_P10_4" value="4" /></td></tr>
                </table>
                <label for="rec_AE_P10">Nivel de desempeño</label>
                <select id="rec_AE_P10"><option value="">Seleccione</option><option value="I">Insatisfactorio</option><option value="B">Básico</option><option value="C">Competente</option><option value="D">Destacado</option></select>
            </fieldset>
            <fieldset>
                <legend>Pregunta 11</legend>
                <table class="clase">
                    <tr><td></td><td>Nunca</td><td>A veces</td><td>Frecuentemente</td><td>Siempre</td></tr>
                    <tr><td>Indicador 1</td><td><input type="radio" id="rec_AE_P11_1_1" name="rec_AE_P11_1" value="1" /></td><td><input type="radio" id="rec_AE_P11_1_2" name="rec_AE_P11_1" value="2" /></td><td><input type="radio" id="rec_AE_P11_1_3" name="rec_AE_P11_1" value="3" /></td><td><input type="radio" id="rec_AE_P11_1_4" name="rec_AE_P11_1" value="4" /></td></tr>
                    <tr><td>Indicador 2</td><td><input type="radio" id="rec_AE_P11_2_1" name="rec_AE_P11_2" value="1" /></td><td><input type="radio" id="rec_AE_P11_2_2" name="rec_AE_P11_2" value="2" /></td><td><input type="radio" id="rec_AE_P11_2_3" name="rec_AE_P11_2" value="3" /></td><td><input type="radio" id="rec_AE_P11_2_4" name="rec_AE_P11_2" value="4" /></td></tr>
                    <tr><td>Indicador 3</td><td><input type="radio" id="rec_AE_P11_3_1" name="rec_AE_P11_3" value="1" /></td><td><input type="radio" id="rec_AE_P11_3_2" name="rec_AE_P11_3" value="2" /></td><td><input type="radio" id="rec_AE_P11_3_3" name="rec_AE_P11_3" value="3" /></td><td><input type="radio" id="rec_AE_P11_3_4" name="rec_AE_P11_3" value="4" /></td></tr>
                    <tr><td>Indicador 4</td><td><input type="radio" id="rec_AE_P11_4_1" name="rec_AE_P11_4" value="1" /></td><td><input type="radio" id="rec_AE_P11_4_2" name="rec_AE_P11_4" value="2" /></td><td><input type="radio" id="rec_AE_P11_4_3" name="rec_AE_P11_4" value="3" /></td><td><input type="radio" id="rec_AE_P11_4_4" name="rec_AE_P11_4" value="4" /></td></tr>
                </table>
                <label for="rec_AE_P11">Nivel de desempeño</label>
                <select id="rec_AE_P11"><option value="">Seleccione</option><option value="I">Insatisfactorio</option><option value="B">Básico</option><option value="C">Competente</option><option value="D">Destacado</option></select>
            </fieldset>
            <fieldset>
                <legend>Pregunta 12</legend>
                <table class="clase">
                    <tr><td></td><td>Nunca</td><td>A veces</td><td>Frecuentemente</td><td>Siempre</td></tr>
                    <tr><td>Indicador 1</td><td><input type="radio" id="rec_AE_P12_1_1" name="rec_AE_P12_1" value="1" /></td><td><input type="radio" id="rec_AE_P12_1_2" name="rec_AE_P12_1" value="2" /></td><td><input type="radio" id="rec_AE_P12_1_3" name="rec_AE_P12_1" value="3" /></td><td><input type="radio" id="rec_AE_P12_1_4" name="rec_AE_P12_1" value="4" /></td></tr>
                    <tr><td>Indicador 2</td><td><input type="radio" id="rec_AE_P12_2_1" name="rec_AE_P12_2" value="1" /></td><td><input type="radio" id="rec_AE_P12_2_2" name="rec_AE_P12_2" value="2" /></td><td><input type="radio" id="rec_AE_P12_2_3" name="rec_AE_P12_2" value="3" /></td><td><input type="radio" id="rec_AE_P12_2_4" name="rec_AE_P12_2" value="4" /></td></tr>
                    <tr><td>Indicador 3</td><td><input type="radio" id="rec_AE_P12_3_1" name="rec_AE_P12_3" value="1" /></td><td><input type="radio" id="rec_AE_P12_3_2" name="rec_AE_P12_3" value="2" /></td><td><input type="radio" id="rec_AE_P12_3_3" name="rec_AE_P12_3" value="3" /></td><td><input type="radio" id="rec_AE_P12_3_4" name="rec_AE_P12_3" value="4" /></td></tr>
                    <tr><td>Indicador 4</td><td><input type="radio" id="rec_AE_P12_4_1" name="rec_AE_P12_4" value="1" /></td><td><input type="radio" id="rec_AE_P12_4_2" name="rec_AE_P12_4" value="2" /></td><td><input type="radio" id="rec_AE_P12_4_3" name="rec_AE_P12_4" value="3" /></td><td><input type="radio" id="rec_AE_P12_4_4" name="rec_AE_P12_4" value="4" /></td></tr>
                </table>
                <label for="rec_AE_P12">Nivel de desempeño</label>
                <select id="rec_AE_P12"><option value="">Seleccione</option><option value="I">Insatisfactorio</option><option value="B">Básico</option><option value="C">Competente</option><option value="D">Destacado</option></select>
            </fieldset>
            <label for="rec_AE_FUND_CONS_CONTEXT">Consideraciones de contexto</label>
            <textarea id="rec_AE_FUND_CONS_CONTEXT" runat="server"></textarea>
            <div class="pregunta">¿Desea incluir el diálogo profesional?</div>
            <input type="radio" id="radio_si" runat="server" name="radio_si" value="OpS" /> Sí
            <input type="radio" id="radio_no" runat="server" name="radio_no" value="OpN" /> No
            <div id="divAporte">
                <label for="rec_AE_FUND_APORTE">Diálogo profesional</label>
                <textarea id="rec_AE_FUND_APORTE" runat="server"></textarea>
            </div>
        </div>
        <img id="guardar2" runat="server" class="guardar" alt="Guardar" title="Guardar" src="../../Imagenes/Guardar.png" />
        <input type="hidden" id="rec_ID_PERIODO" runat="server" />
        <input type="hidden" id="rec_RUT_DOCENTE" runat="server" />
        <input type="hidden" id="rec_ID_EVALUACION" runat="server" />
        <input type="hidden" id="boRegistryMode" runat="server" />
        <input type="hidden" id="ErrorMessage" runat="server" />
        <input type="hidden" id="MyRowstamp" runat="server" />
        <input type="hidden" id="rec_AE_P1_T" runat="server" />
        <input type="hidden" id="rec_AE_P2_T" runat="server" />
        <input type="hidden" id="rec_AE_P3_T" runat="server" />
        <input type="hidden" id="rec_AE_P4_T" runat="server" />
        <input type="hidden" id="rec_AE_P5_T" runat="server" />
        <input type="hidden" id="rec_AE_P6_T" runat="server" />
        <input type="hidden" id="rec_AE_P7_T" runat="server" />
        <input type="hidden" id="rec_AE_P8_T" runat="server" />
        <input type="hidden" id="rec_AE_P9_T" runat="server" />
        <input type="hidden" id="rec_AE_P10_T" runat="server" />
        <input type="hidden" id="rec_AE_P11_T" runat="server" />
        <input type="hidden" id="rec_AE_P12_T" runat="server" />
        <input type="hidden" id="OpSN" runat="server" />
        <input type="hidden" id="acceso" runat="server" />
        <input type="hidden" id="rec_NOMBRE_TABLA" runat="server" value="AE" />
        <input type="hidden" id="rec_ID_TABLA" runat="server" />
        <input type="hidden" id="Cod_Nivel" runat="server" />
        <input type="hidden" id="fechaAccceso" />
        <input type="hidden" id="datefinal" />
    </form>
</body>
</html>

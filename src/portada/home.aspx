<%@ Page Language="C#" AutoEventWireup="false" Inherits="PlataformaDocente.Home" %>
<!DOCTYPE html>
<html lang="es">
<head>
    <meta charset="utf-8" />
    <title>Plataforma Docente - Inicio</title>
    <style>
        body { font-family: Arial, sans-serif; margin: 1em; }
        .botonPF { margin: 0.3em; }
        .dialogo { position: fixed; top: 5%; left: 10%; width: 80%; max-height: 85%; overflow: auto;
                   background: #fff; border: 1px solid #666; padding: 1em; box-shadow: 0 0 1em #888; }
        .copiaLado { display: flex; gap: 1em; }
        .copiaLado > div { flex: 1; }
        #tblInformeCopia td, #tblInformeCopia th { border: 1px solid #ccc; padding: 0.2em 0.5em; }
    </style>
    <script src="../Scripts/comun.js"></script>
    <script src="../Scripts/home.js"></script>
</head>
<body>
    <form id="form1">
        <h2 id="label_bienvenido" runat="server"></h2>
        <h3 id="label_evidencia" runat="server"></h3>
        <div id="Alerta_BO" style="display: none">El período de elaboración del Portafolio ha finalizado.</div>
        <div id="banner2" runat="server"></div>
        <div id="banner3" runat="server"></div>
        <table>
            <tr>
                <td>
                    <button type="button" id="AE" class="botonPF">Autoevaluación</button>
                    <button type="button" id="btn_manual_ae" class="botonPF">Manual Autoevaluación</button>
                    <button type="button" id="btn_avance_ae" class="botonPF">Avance Autoevaluación</button>
                </td>
            </tr>
            <tr>
                <td>
                    <button type="button" id="T1" class="botonPF">Tarea 1: Planificación</button>
                    <button type="button" id="T2" class="botonPF">Tarea 2: Evaluación</button>
                    <button type="button" id="T3" class="botonPF">Tarea 3: Reflexión</button>
                    <button type="button" id="T4" class="botonPF">Tarea 4: Clase grabada</button>
                    <button type="button" id="T5" class="botonPF">Tarea 5: Trabajo colaborativo</button>
                </td>
            </tr>
            <tr>
                <td>
                    <button type="button" id="btn_manual_pf" class="botonPF">Manual Portafolio</button>
                    <button type="button" id="btn_obj_curr" class="botonPF">Objetivos curriculares</button>
                    <button type="button" id="btn_avance_pf" class="botonPF">Avance Portafolio</button>
                </td>
            </tr>
            <tr>
                <td id="tdBtnInformeCopia"></td>
            </tr>
            <tr>
                <td id="tdBtnAutorizacion" style="display: none">
                    <button type="button" id="btnFormAutorizacion" class="botonPF">Autorización uso de datos</button>
                </td>
            </tr>
            <tr>
                <td id="tdBtnAyuda"><button type="button" id="btn_ayuda" class="botonPF">Ayuda</button></td>
            </tr>
        </table>
        <div id="banner4" runat="server"></div>

        <div id="dlgAutorizacion" class="dialogo" style="display: none">
            <h3>Autorización de uso y almacenamiento de datos</h3>
            <p>Con fecha <span id="lblformAutor_Fecha"></span> de <span id="lblformAutor_Mes"></span>,
                yo, <span id="lblformAutor_Nombre"></span>, RUT <span id="lblformAutor_Rut"></span>:</p>
            <p><label><input type="radio" id="rdAutorizo" name="autoriza" value="1" /> Autorizo</label>
                <label><input type="radio" id="rdNoAutorizo" name="autoriza" value="2" /> No autorizo</label></p>
            <p>el uso y almacenamiento de mis datos.</p>
            <button type="button" id="btnContinuar">Continuar</button>
            <button type="button" id="btnCerrarAutorizacion">Cerrar</button>
        </div>

        <div id="dlgInformeCopia" class="dialogo" style="display: none">
            <h3>Informe comparativo de evidencias</h3>
            <table id="tblInformeCopia">
                <thead><tr><th>Docente</th><th>Período</th><th>T1</th><th>T2</th><th>T3</th><th>T4</th><th>T5</th></tr></thead>
                <tbody></tbody>
            </table>
            <p><button type="button" id="btnPaginaAnterior">&lt;</button> <span id="lblPagina"></span>
                <button type="button" id="btnPaginaSiguiente">&gt;</button></p>
            <input type="button" id="btnDescargaPDF" value="Descargar PDF" />
            <button type="button" id="btnCerrarInformeCopia">Cerrar</button>
            <span id="lblGenerando"></span>
        </div>

        <div id="dlgCopia" class="dialogo" style="display: none">
            <div id="divCopia"></div>
            <button type="button" id="btnCerrarCopia">Cerrar</button>
        </div>

        <div id="dlgAtencion" class="dialogo" style="display: none">
            <div id="divAtencion"></div>
            <button type="button" id="btnCerrarAtencion">Cerrar</button>
        </div>

        <input type="hidden" id="LISTA_CAMPOS_SELECT" name="LISTA_CAMPOS_SELECT" value="DOCENTE,PERIODO,T1,T2,T3,T4,T5" />
        <input type="hidden" id="LISTA_CAMPOS_FORMATOS" name="LISTA_CAMPOS_FORMATOS" value=",,,,,," />
        <input type="hidden" id="LISTA_CAMPOS_LARGOS" name="LISTA_CAMPOS_LARGOS" value=",,,,,," />
        <input type="hidden" id="LISTA_CAMPOS_ALINEACION" name="LISTA_CAMPOS_ALINEACION" value="left,center,center,center,center,center,center" />
        <input type="hidden" id="iCurrentRow" name="iCurrentRow" value="0" />
        <input type="hidden" id="iLinkColum" name="iLinkColum" value="-1" />
        <input type="hidden" id="stRefrescarBoset" name="stRefrescarBoset" value="N" />
        <input type="hidden" id="stPreFilter" name="stPreFilter" value="" />
        <input type="hidden" id="stMode" name="stMode" value="" />
        <input type="hidden" id="iTimeOut" runat="server" />
        <input type="hidden" id="stServerPageLoadError" value="" />
        <input type="hidden" id="stReturnURL" value="" />
        <input type="hidden" id="onDialog" value="" />
        <input type="hidden" id="primeraVez" runat="server" />
        <input type="hidden" id="primeraVezMod" runat="server" />
        <input type="hidden" id="manual_PF_Serv" runat="server" />
        <input type="hidden" id="manual_PF_Cli" runat="server" />
        <input type="hidden" id="manual_AE_Serv" runat="server" />
        <input type="hidden" id="manual_AE_Cli" runat="server" />
        <input type="hidden" id="Obj_curr_Serv" runat="server" />
        <input type="hidden" id="Obj_curr_Cli" runat="server" />
        <input type="hidden" id="nivel" runat="server" />
        <input type="hidden" id="C1_1" value="" />
        <input type="hidden" id="C1_2" value="" />
        <input type="hidden" id="C1_3" value="" />
        <input type="hidden" id="C2_1" value="" />
        <input type="hidden" id="C2_2" value="" />
        <input type="hidden" id="C2_3" value="" />
        <input type="hidden" id="Art_70" runat="server" />
        <input type="hidden" id="idEvaluacion" runat="server" />
        <input type="hidden" id="uso_datos" value="" />
        <input type="hidden" id="dependencia" runat="server" />
        <input type="hidden" id="mostrarInfoCierrePF" value="" />
        <input type="hidden" id="MostrarAlertaCierrePortafolio" runat="server" />
        <input type="hidden" id="MostrarFormAutorizacion" runat="server" />
        <input type="hidden" id="MostarBotonFormulario" runat="server" />
        <input type="hidden" id="MostrarBotonCopia" value="" />
        <input type="hidden" id="MostrarBotonCopiaPSAD" value="" />
        <input type="hidden" id="datefinal" value="" />
        <input type="hidden" id="contenidoalerta" value="" />
    </form>
</body>
</html>

// Home (portada/home.aspx): opens the forms, downloads manuals, the data-use authorization form
// and the comparative evidence report.
var URL_DESCARGA = '../AplicacionesBosetToFileDownload.aspx';
var URL_FICHAS = '../Formularios/Fichas/Fichas.aspx';
var EXTENSION_AYUDA = '.pdf';
var copia = { filas: [], inicio: 0, largo: 10, eco: 0 };

// AE asks Fichas about the self-assessment dates, T1..T5 about the portfolio dates.
function abrirFicha(ficha) {
    llamarMetodo(URL_FICHAS + '/fnValidarIngreso', { _Ficha: ficha === 'AE' ? 'AE' : 'PF' }, function (r) {
        if (r.__error) { mostrarError(r.__error); return; }
        location.href = URL_FICHAS + '?Ficha=' + ficha;
    });
}

// Manuals and curricular objectives live in the folder of PathAyudaDocente (download Tipo 1).
function descargarAyuda(idServidor, idCliente) {
    var servidor = $id(idServidor).value + EXTENSION_AYUDA;
    llamarMetodo('home.aspx/DescargarManuales', {}, function (r) {
        if (r.__error) { mostrarError(r.__error); return; }
        llamarMetodo('home.aspx/DescargarArchivo', { keypath: 'PathAyudaDocente', nombre_servidor: servidor }, function (r2) {
            if (r2.__error) { mostrarError(r2.__error); return; }
            descargarArchivo(URL_DESCARGA, { Tipo: '1', NombreServidor: servidor, NombreCliente: $id(idCliente).value + EXTENSION_AYUDA });
        });
    });
}

function abrirAutorizacion() {
    llamarMetodo('home.aspx/showFormAutorizacion', {}, function (r) {
        if (r.__error) { mostrarError(r.__error); return; }
        $id('lblformAutor_Fecha').textContent = r.__Fecha;
        $id('lblformAutor_Mes').textContent = r.__Mes;
        $id('lblformAutor_Nombre').textContent = r.__Nombre;
        $id('lblformAutor_Rut').textContent = r.__Rut;
        $id('rdAutorizo').checked = r.__Marca == 1;
        $id('rdNoAutorizo').checked = r.__Marca == 2;
        mostrar('dlgAutorizacion', true);
    });
}

// 1 = autorizo, 2 = no autorizo: 0 is the stored "not answered yet".
function guardarAutorizacion() {
    var autoriza = $id('rdAutorizo').checked ? 1 : ($id('rdNoAutorizo').checked ? 2 : 0);
    llamarMetodo('home.aspx/SaveDataFormAutorizacion', { autoriza: autoriza }, function (r) {
        if (r.__error) { mostrarError(r.__error); return; }
        $id('MostrarFormAutorizacion').value = '0';
        mostrar('dlgAutorizacion', false);
    });
}

function abrirInformeCopia(ev) {
    ev.preventDefault();
    copia.eco++;
    var params = [{ name: 'sEcho', value: String(copia.eco) }, { name: 'iDisplayLength', value: String(copia.largo) },
        { name: 'iDisplayStart', value: '0' }, { name: 'sSortDir_0', value: 'asc' }, { name: 'bOnlySelectedIds', value: 'false' }];
    ['LISTA_CAMPOS_SELECT', 'LISTA_CAMPOS_FORMATOS', 'LISTA_CAMPOS_LARGOS', 'LISTA_CAMPOS_ALINEACION',
        'stRefrescarBoset', 'iLinkColum', 'stPreFilter'].forEach(function (n) { params.push({ name: n, value: $id(n).value }); });
    llamarMetodo('home.aspx/showInformeCopia', { gridParams: params }, function (r) {
        if (r.__error) { mostrarError(r.__error); return; }
        copia.filas = r.aaData || [];
        copia.inicio = 0;
        mostrarPaginaCopia();
        mostrar('dlgInformeCopia', true);
    });
}

// The method answers every row; the grid shows them a page at a time.
function mostrarPaginaCopia() {
    var html = '', fin = Math.min(copia.inicio + copia.largo, copia.filas.length);
    for (var i = copia.inicio; i < fin; i++) {
        html += '<tr><td>' + copia.filas[i].join('</td><td>') + '</td></tr>';
    }
    $id('tblInformeCopia').tBodies[0].innerHTML = html;
    $id('lblPagina').textContent = copia.filas.length === 0 ? 'Sin registros' :
        (copia.inicio + 1) + ' - ' + fin + ' de ' + copia.filas.length;
}

function paginaCopia(paso) {
    var inicio = copia.inicio + paso * copia.largo;
    if (inicio < 0 || inicio >= copia.filas.length) { return; }
    copia.inicio = inicio;
    mostrarPaginaCopia();
}

// Called by the links of the grid's T2, T3 and T5 cells.
function mostrar_copia(idEva, tarea, nom1, nom2, nom3, periodo) {
    var datos = { idEva: String(idEva), Tarea: String(tarea), NomTarea1: nom1, NomTarea2: nom2, NomTarea3: nom3, Periodo: String(periodo) };
    llamarMetodo('home.aspx/InformeCopia', datos, function (r) {
        if (r.__error) { mostrarError(r.__error); return; }
        var div = $id('divCopia'), col1 = document.createElement('div'), col2 = document.createElement('div'), destino = col1;
        div.innerHTML = r.__body;
        // The teacher's own answers on the left, the other teacher's (from "DATOS DOCENTE 2" on) on the right.
        Array.prototype.slice.call(div.childNodes).forEach(function (n) {
            if (n.textContent.indexOf('DATOS DOCENTE 2') >= 0) { destino = col2; }
            destino.appendChild(n);
        });
        div.className = 'copiaLado';
        div.appendChild(col1);
        div.appendChild(col2);
        var nombres = [r.__NOMBRE_TAREA1, r.__NOMBRE_TAREA2, r.__NOMBRE_TAREA3];
        for (var k = 1; k <= 3; k++) {
            if (r['__T' + tarea + 'C1_' + k] === undefined) { continue; }
            $id('C1_' + k).value = r['__T' + tarea + 'C1_' + k];
            $id('C2_' + k).value = r['__T' + tarea + 'C2_' + k];
            var propio = $id(nombres[k - 1] + '1'), otro = $id(nombres[k - 1] + '2');
            if (propio) { propio.textContent = $id('C1_' + k).value; }
            if (otro) { otro.textContent = $id('C2_' + k).value; }
        }
        mostrar('dlgCopia', true);
    });
}

function descargarPDFCopia() {
    $id('btnDescargaPDF').disabled = true;
    $id('lblGenerando').textContent = 'Generando PDF...';
    llamarMetodo('home.aspx/descargaPDFCOPIA', {}, function (r) {
        $id('btnDescargaPDF').disabled = false;
        $id('lblGenerando').textContent = '';
        if (r.__error) { mostrarError(r.__error); return; }
        // The report's PDFs are in the folder of pathDescargarPDFCOPIA, download Tipo 7 in web.config.
        descargarArchivo(URL_DESCARGA, { Tipo: '7', NombreServidor: r.__NombreServidor, NombreCliente: r.__NombreServidor });
    });
}

document.addEventListener('DOMContentLoaded', function () {
    if ($id('primeraVez').value === '1') { location.href = 'DocentePrimeraVez.aspx'; return; }
    ['AE', 'T1', 'T2', 'T3', 'T4', 'T5'].forEach(function (f) { alClic(f, function () { abrirFicha(f); }); });
    alClic('btn_manual_ae', function () { descargarAyuda('manual_AE_Serv', 'manual_AE_Cli'); });
    alClic('btn_manual_pf', function () { descargarAyuda('manual_PF_Serv', 'manual_PF_Cli'); });
    alClic('btn_obj_curr', function () { descargarAyuda('Obj_curr_Serv', 'Obj_curr_Cli'); });
    alClic('btn_avance_ae', function () { location.href = 'AvanceAutoevaluacion.aspx'; });
    alClic('btn_avance_pf', function () { location.href = 'AvancePortafolio.aspx'; });
    alClic('btn_ayuda', function () { location.href = 'Ayuda.aspx'; });
    alClic('btnFormAutorizacion', abrirAutorizacion);
    alClic('btnContinuar', guardarAutorizacion);
    alClic('btnPaginaAnterior', function () { paginaCopia(-1); });
    alClic('btnPaginaSiguiente', function () { paginaCopia(1); });
    alClic('btnDescargaPDF', descargarPDFCopia);
    alClic('btnCerrarInformeCopia', function () { mostrar('dlgInformeCopia', false); });
    alClic('btnCerrarCopia', function () { mostrar('dlgCopia', false); });
    alClic('btnCerrarAutorizacion', function () { mostrar('dlgAutorizacion', false); });
    alClic('btnCerrarAtencion', function () { mostrar('dlgAtencion', false); });

    if ($id('MostrarAlertaCierrePortafolio').value === '1') { mostrar('Alerta_BO', true); }
    if ($id('MostarBotonFormulario').value === '1') { $id('tdBtnAutorizacion').style.display = ''; }
    if ($id('MostrarFormAutorizacion').value === '1') { abrirAutorizacion(); }
    if ($id('primeraVezMod').value === '1') {
        llamarMetodo('home.aspx/msjeAtencion', {}, function (r) {
            if (r.__error) { mostrarError(r.__error); return; }
            $id('divAtencion').innerHTML = r.__body;
            mostrar('dlgAtencion', true);
        });
    }
    llamarMetodo('home.aspx/BtsCopia', {}, function (r) {
        if (r.__error) { mostrarError(r.__error); return; }
        $id('tdBtnInformeCopia').innerHTML = r.__body;
        var boton = $id('tdBtnInformeCopia').querySelector('button');
        if (boton) { boton.addEventListener('click', abrirInformeCopia); }
    });
});

// Shared by the form pages shown inside Fichas.aspx (Autoevaluacion, Tarea1..Tarea4,
// T5_Gestion_de_la_Formacion_en_Aula): shows the variant of the teacher's level, saves through the
// page's SaveData and handles the attachments of T2, T4 and T5.

var paginaActual = window.location.pathname.split('/').pop();

function marcado(id) { var e = $id(id); return !!(e && e.checked); }

function mostrarMensaje(texto, esError) {
    var div = $id('mensaje');
    div.textContent = texto;
    div.className = esError ? 'mensaje error' : 'mensaje';
    div.style.display = texto ? 'block' : 'none';
}

function guardar() {
    if (this.hasAttribute('disabled') || valor('acceso') !== 'E') { return; }
    validar_evaluacion(valor('rec_ID_EVALUACION'), function () {
        if (valor('rec_NOMBRE_TABLA') === 'AE') { armarRespuestasAE(); }
        var campos = camposFormulario($id('frmRegistry')).filter(function (c) { return c.name.indexOf('__') !== 0; });
        llamarMetodo(paginaActual + '/SaveData', { mode: valor('boRegistryMode'), formVars: campos }, function (r) {
            if (r.__error) { mostrarMensaje(r.__error, true); return; }
            if (r.__datefinal === 'N') {
                $id('datefinal').value = 'N';
                mostrar('guardar1', false);
                mostrar('guardar2', false);
                mostrarMensaje('El plazo para modificar la autoevaluación terminó. Los datos no se guardaron.', true);
                return;
            }
            $id('MyRowstamp').value = r.ROWSTAMP;
            mostrarMensaje('Los datos fueron guardados.', false);
            if (window.parent !== window && window.parent.reiniciarReloj) { window.parent.reiniciarReloj(); }
        });
    });
}

// The expected-performance image (DesEsp), shown over the page until clicked.
function verDesempeno() {
    var capa = document.createElement('div');
    capa.className = 'capa';
    var imagen = document.createElement('img');
    imagen.src = valor('DesEsp');
    imagen.width = parseInt(valor('DesEspWidth'), 10);
    imagen.height = parseInt(valor('DesEspHeight'), 10);
    capa.appendChild(imagen);
    capa.onclick = function () { document.body.removeChild(capa); };
    document.body.appendChild(capa);
}

// Self-assessment: rec_AE_Pq_T holds 5 characters, the frequency (1-4) of indicators 1-4 and the
// rating (I/B/C/D); '_' marks a blank, which SaveData turns into a space.
function cargarRespuestasAE() {
    for (var q = 1; q <= 12; q++) {
        var texto = valor('rec_AE_P' + q + '_T');
        for (var i = 1; i <= 4; i++) {
            var radio = $id('rec_AE_P' + q + '_' + i + '_' + texto.charAt(i - 1));
            if (radio) { radio.checked = true; }
        }
        $id('rec_AE_P' + q).value = /^[IBCD]$/.test(texto.charAt(4)) ? texto.charAt(4) : '';
    }
}

function armarRespuestasAE() {
    for (var q = 1; q <= 12; q++) {
        var texto = '';
        for (var i = 1; i <= 4; i++) {
            var elegido = document.querySelector('input[name="rec_AE_P' + q + '_' + i + '"]:checked');
            texto += elegido ? elegido.value : '_';
        }
        $id('rec_AE_P' + q + '_T').value = texto + ($id('rec_AE_P' + q).value || '_');
    }
}

// radio_si and radio_no post under their own names, so the script keeps them exclusive.
function elegirDialogo() {
    if (this.checked) { $id(this.id === 'radio_si' ? 'radio_no' : 'radio_si').checked = false; }
    mostrar('divAporte', marcado('radio_si'));
}

// Task 2: type A asks for the activity and pauta A; type B for the test or guide, pauta B and the instructions.
function mostrarTipoT2() {
    ['', '_TP'].forEach(function (tp) {
        var a = marcado('rec_T2' + tp + '_TIPO_EVALUACION_OPCION1');
        var b = marcado('rec_T2' + tp + '_TIPO_EVALUACION_OPCION2');
        var sufijo = tp ? 'TP' : '';
        mostrar('divPregB1' + sufijo, a);
        mostrar('divPregC1' + sufijo, a);
        mostrar('divPregB2' + sufijo, b);
        mostrar('divPregC2' + sufijo, b);
        mostrar('divPregD1' + sufijo, b);
    });
}

// Task 5: the texts belong to Módulo 3; the option table is absent when modo is not Normal.
function mostrarOpcionT5() {
    mostrar('divTextosT5', !$id('rec_T5_M3_OPCION1') || marcado('rec_T5_M3_OPCION1'));
}

// ---- Attachments (T2, T4, T5). The lists that cargarTabla builds call these four functions. ----

function cargar_tabla(tipoMaterial, contenedor) {
    var datos = { nombreTabla: valor('rec_NOMBRE_TABLA'), idTabla: parseInt(valor('rec_ID_TABLA'), 10) || 0, tipoMaterial: tipoMaterial };
    llamarMetodo(paginaActual + '/cargarTabla', datos, function (r) {
        if (r.__error) { mostrarMensaje(r.__error, true); return; }
        $id(contenedor).innerHTML = r.__body;
    });
}

function descargar_documento(idDocumento) {
    llamarMetodo('Fichas.aspx/DescargaDocumento', { idDocumento: String(idDocumento) }, function (r) {
        if (r.__error) { mostrarMensaje(r.__error, true); return; }
        descargarArchivo('../../AplicacionesBosetToFileDownload.aspx', {
            Tipo: '0', Ano: r.__ano, Evaluacion: r.__eval, NombreServidor: r.__servidor, NombreCliente: r.__cliente
        });
    });
}

function eliminar_documento(idDocumento, idTabla, tabla, idAplicacion, tipoMaterial, callback) {
    var datos = { idDocumento: String(idDocumento), idTabla: String(idTabla), Tabla: tabla, idApliccion: String(idAplicacion) };
    llamarMetodo('Fichas.aspx/EliminarDocumento', datos, function (r) {
        if (r.__error) { mostrarMensaje(r.__error, true); return; }
        mostrarMensaje(r.__message, false);
        callback();
    });
}

// Adds (idDocumento 0) or replaces a file: SubirDocumento.ashx stores it and its PD_DOCUMENTO row.
function cargar_documento(idDocumento, tipoMaterial, callback) {
    var entrada = document.createElement('input');
    entrada.type = 'file';
    entrada.onchange = function () {
        if (!entrada.files.length) { return; }
        $id('rec_ID_DOCUMENTO').value = idDocumento;
        $id('rec_NOMBRE_CAMPO').value = tipoMaterial;
        var datos = new FormData();
        ['rec_NOMBRE_TABLA', 'rec_ID_TABLA', 'rec_ID_DOCUMENTO', 'rec_NOMBRE_CAMPO', 'Id_Aplicacion'].forEach(function (n) {
            datos.append(n, valor(n));
        });
        datos.append('tipoMaterial', tipoMaterial);
        datos.append('archivo', entrada.files[0]);
        var xhr = new XMLHttpRequest();
        xhr.open('POST', 'SubirDocumento.ashx', true);
        xhr.onload = function () {
            var r;
            try { r = JSON.parse(xhr.responseText).d; } catch (e) { r = { __error: xhr.status + ' ' + xhr.statusText }; }
            if (r.__error) { mostrarMensaje(r.__error, true); return; }
            mostrarMensaje(r.__message, false);
            callback();
        };
        xhr.onerror = function () { mostrarMensaje('No hay conexión con el servidor.', true); };
        xhr.send(datos);
    };
    entrada.click();
}

document.addEventListener('DOMContentLoaded', function () {
    var tabla = valor('rec_NOMBRE_TABLA');
    var tp = valor('Cod_Nivel') === 'EMTP' && !!$id('divDetalleTP');
    var editable = valor('acceso') === 'E';
    if (valor('ErrorMessage')) { mostrarMensaje(valor('ErrorMessage'), true); }
    mostrar('divDetalle', !tp);
    mostrar('divDetalleTP', tp);
    mostrar('tb_T1_ASIGNATURA', valor('Cod_Subsector') === 'EAEMCN');
    mostrar('tb_T4_ASIGNATURA', valor('Cod_Subsector') === 'EAEMCN');
    ['guardar1', 'guardar2'].forEach(function (id) {
        mostrar(id, editable);
        if ($id(id)) { $id(id).onclick = guardar; }
    });
    if ($id('desempeno')) {
        mostrar('desempeno', valor('DesEsp') !== '');
        $id('desempeno').onclick = verDesempeno;
    }
    var agregar = document.querySelectorAll('button.agregar');
    for (var i = 0; i < agregar.length; i++) {
        agregar[i].style.display = editable ? '' : 'none';
        agregar[i].onclick = function () {
            var material = this.getAttribute('data-material'), lista = this.getAttribute('data-lista');
            cargar_documento(0, material, function () { cargar_tabla(material, lista); });
        };
    }
    var listas = $id(tp ? 'divDetalleTP' : 'divDetalle').querySelectorAll('div[data-material]');
    for (var j = 0; j < listas.length; j++) { cargar_tabla(listas[j].getAttribute('data-material'), listas[j].id); }
    if (tabla === 'AE') {
        cargarRespuestasAE();
        $id('radio_si').onclick = elegirDialogo;
        $id('radio_no').onclick = elegirDialogo;
        mostrar('divAporte', marcado('radio_si'));
    } else if (tabla === 'T2') {
        ['rec_T2_TIPO_EVALUACION_OPCION1', 'rec_T2_TIPO_EVALUACION_OPCION2', 'rec_T2_TP_TIPO_EVALUACION_OPCION1',
            'rec_T2_TP_TIPO_EVALUACION_OPCION2'].forEach(function (id) { $id(id).onclick = mostrarTipoT2; });
        mostrarTipoT2();
    } else if (tabla === 'T5') {
        if ($id('rec_T5_M3_OPCION1')) {
            $id('rec_T5_M3_OPCION1').onclick = mostrarOpcionT5;
            $id('rec_T5_M3_OPCION2').onclick = mostrarOpcionT5;
        }
        mostrarOpcionT5();
    }
});

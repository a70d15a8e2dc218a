// Shared by every page: calls page methods, collects form fields, posts downloads and finds elements.

function $id(id) { return document.getElementById(id); }
function valor(id) { var e = $id(id); return e ? e.value : ''; }
function mostrar(id, visible) { var e = $id(id); if (e) { e.style.display = visible ? '' : 'none'; } }
function alClic(id, accion) { var e = $id(id); if (e) { e.onclick = accion; } }

// Calls a page method (POST Page.aspx/Method with a JSON body) and hands listo the object the
// method wrote: its "d" member (with any members written beside it) when it has one, else the whole object.
function llamarMetodo(url, datos, listo) {
    var xhr = new XMLHttpRequest();
    xhr.open('POST', url, true);
    xhr.setRequestHeader('Content-Type', 'application/json; charset=utf-8');
    xhr.onload = function () {
        var r;
        try {
            r = JSON.parse(xhr.responseText).d;
            r = (typeof r === 'string' && r !== '') ? JSON.parse(r) : r;
            if (r && r.d !== undefined) { for (var k in r) { if (k !== 'd') { r.d[k] = r[k]; } } r = r.d; }
            if (r === null || r === undefined || r === '') { r = { __error: 'Respuesta vacía del servidor.' }; }
        } catch (e) {
            r = { __error: xhr.status + ' ' + xhr.statusText };
        }
        listo(r);
    };
    xhr.onerror = function () { listo({ __error: 'No hay conexión con el servidor.' }); };
    xhr.send(JSON.stringify(datos || {}));
}

// The fields of a form as [{name, value}], as a browser would post them.
function camposFormulario(form) {
    var campos = [];
    for (var i = 0; i < form.elements.length; i++) {
        var el = form.elements[i];
        if (!el.name || el.disabled || /^(button|submit|reset|file)$/i.test(el.type)) { continue; }
        if (/^(radio|checkbox)$/i.test(el.type) && !el.checked) { continue; }
        campos.push({ name: el.name, value: el.value });
    }
    return campos;
}

// Posts the fields to the download page, which answers with the file.
function descargarArchivo(urlPagina, campos) {
    var form = document.createElement('form');
    form.method = 'POST';
    form.action = urlPagina;
    for (var nombre in campos) {
        var input = document.createElement('input');
        input.type = 'hidden';
        input.name = nombre;
        input.value = campos[nombre];
        form.appendChild(input);
    }
    document.body.appendChild(form);
    form.submit();
    document.body.removeChild(form);
}

function mostrarError(texto) {
    var div = document.createElement('div');
    div.innerHTML = texto;
    alert(div.textContent || div.innerText || texto);
}

// Fichas.aspx/validar_evaluacion: the session may now hold another teacher's evaluation (staff switched
// teacher in another tab); then the user goes back to Home.
function validar_evaluacion(idEvaluacion, continuar) {
    llamarMetodo('Fichas.aspx/validar_evaluacion', { idEvaluacion: String(idEvaluacion) }, function (r) {
        if (r.__Estado === 'S') { continuar(); return; }
        if (r.__error) { mostrarError(r.__error); return; }
        mostrarError('La sesión corresponde ahora a otra evaluación. Vuelva a abrir la ficha desde el inicio.');
        window.top.location.href = '../../portada/home.aspx';
    });
}

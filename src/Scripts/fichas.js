// Fichas.aspx: the tab bar (AE, T1..T5) and the frame in divApplication that holds the chosen form page.

var paginasFicha = {
    AE: 'Autoevaluacion.aspx', T1: 'Tarea1.aspx', T2: 'Tarea2.aspx', T3: 'Tarea3.aspx', T4: 'Tarea4.aspx',
    T5: 'T5_Gestion_de_la_Formacion_en_Aula.aspx'
};
var relojSesion = null;

function avisoFicha(texto) {
    var alerta = document.getElementById('Alerta_BO');
    alerta.textContent = texto;
    alerta.style.display = texto ? 'block' : 'none';
}

function abrir_ficha(ficha) {
    if (!paginasFicha[ficha]) { return; }
    avisoFicha('');
    llamarMetodo('Fichas.aspx/fnValidarIngreso', { _Ficha: ficha === 'AE' ? 'AE' : 'PF' }, function (r) {
        if (r.__error) { avisoFicha(r.__error); return; }
        validar_evaluacion(document.getElementById('idEvaluacion').value, function () {
            document.getElementById('tipo_ficha').value = ficha;
            for (var codigo in paginasFicha) {
                document.getElementById(codigo).className = codigo === ficha ? 'activa' : '';
            }
            var marco = document.createElement('iframe');
            marco.id = 'marcoFicha';
            marco.src = paginasFicha[ficha];
            marco.onload = reiniciarReloj;
            var contenedor = document.getElementById('divApplication');
            contenedor.innerHTML = '';
            contenedor.appendChild(marco);
        });
    });
}

// iTimeOut is the session timeout in milliseconds; the form pages restart it on each save.
function reiniciarReloj() {
    var espera = parseInt(document.getElementById('iTimeOut').value, 10);
    if (!espera) { return; }
    clearTimeout(relojSesion);
    relojSesion = setTimeout(function () {
        avisoFicha('Su sesión expiró por inactividad. Vuelva a ingresar.');
    }, espera);
}

document.addEventListener('DOMContentLoaded', function () {
    for (var codigo in paginasFicha) {
        document.getElementById(codigo).onclick = function () { abrir_ficha(this.id); };
    }
    reiniciarReloj();
    abrir_ficha(document.getElementById('tipo_ficha').value);
});

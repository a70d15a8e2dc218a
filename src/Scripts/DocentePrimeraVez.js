// First-visit page (portada/DocentePrimeraVez.aspx): saves the teacher's data, then shows the notice.
(function () {
    var form = document.getElementById('formPrincipal');

    if (valor('MensajeError')) { mostrarError(valor('MensajeError')); }

    // The server reads neither repeated field, so both pairs are compared here.
    document.getElementById('btnGrabarDown').onclick = function () {
        if (valor('primeraVez') === '1' && valor('password') === '') { mostrarError('Debe ingresar una contraseña.'); return; }
        if (valor('password') !== valor('password_reingresado')) { mostrarError('Las contraseñas son distintas.'); return; }
        if (valor('email') !== valor('email_reingresado')) { mostrarError('Los correos electrónicos son distintos.'); return; }
        llamarMetodo('DocentePrimeraVez.aspx/SaveData', { formVars: camposFormulario(form) }, function (r) {
            if (r.__error) { mostrarError(r.__error); return; }
            llamarMetodo('DocentePrimeraVez.aspx/MsjeImportante', {}, function (m) {
                if (m.__error) { mostrarError(m.__error); return; }
                document.getElementById('datos').style.display = 'none';
                document.getElementById('importante').innerHTML = m.__body;
                document.getElementById('continuar').onclick = function () { location.href = 'home.aspx'; };
            });
        });
    };
})();

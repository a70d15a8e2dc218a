// Password change page reached from the recovery mail (cambiarcontrasena.aspx?aux=...&ap=...).
(function () {
    var aceptar = document.getElementById('btn_ACEPTAR');
    if (!aceptar) { return; }

    aceptar.onclick = function () {
        var datos = {
            password: valor('in_CONTRASENA1'), repassword: valor('in_CONTRASENA2'),
            correo: valor('correo'), nombredocente: valor('in_NOMBRE'),
            aux: valor('aux'), ap: valor('ap')
        };
        llamarMetodo('cambiarcontrasena.aspx/SavePass', datos, function (r) {
            if (r.__error) { document.getElementById('loginLabel').innerHTML = r.__error; return; }
            mostrarError(r.__message);
            location.href = valor('localurl');
        });
    };

    document.getElementById('btn_CANCELAR').onclick = function () {
        location.href = valor('localurl');
    };
})();

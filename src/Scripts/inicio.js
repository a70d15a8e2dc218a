// Sign-in page (inicio.aspx): password recovery through the page methods of the Login class.
(function () {
    var recupera = document.getElementById('recupera');
    var mensaje = document.getElementById('loginLabel');

    // Opens the recovery box only while the sign-in period is open.
    document.getElementById('lnkRecuperar').onclick = function () {
        llamarMetodo('inicio.aspx/fnValidarFechaRecuperarPass', {}, function (r) {
            if (r.__error) { mensaje.innerHTML = r.__error; return; }
            mensaje.innerHTML = '';
            recupera.style.display = 'block';
            document.getElementById('txtLoginRecupera').focus();
        });
        return false;
    };

    document.getElementById('btnVolver').onclick = function () {
        recupera.style.display = 'none';
        mensaje.innerHTML = '';
    };

    // The RUT goes with its check digit (the method drops the last character).
    document.getElementById('btnConfirmar').onclick = function () {
        var rut = document.getElementById('txtLoginRecupera').value;
        llamarMetodo('inicio.aspx/RecuperarClave', { user: rut }, function (r) {
            mensaje.innerHTML = r.__error ? r.__error : (r.__message || '');
            if (!r.__error) { recupera.style.display = 'none'; }
        });
    };
})();

// Staff page (portada/Seleccionar.aspx): loads the chosen teacher into the session, then opens Home.
document.getElementById('btnIngresar').onclick = function () {
    llamarMetodo('Seleccionar.aspx/SeleccionarDocente', { rut: document.getElementById('txtRut').value }, function (r) {
        if (r.__error) { mostrarError(r.__error); return; }
        location.href = 'home.aspx';
    });
};

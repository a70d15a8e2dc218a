// Ayuda (portada/Ayuda.aspx): the menu links call CargarAcordeon(idBanner, row), which shows that
// topic's entries as an accordion: one title open at a time.
function CargarAcordeon(idBanner, fila) {
    llamarMetodo('Ayuda.aspx/CargarAcordeon', { idBanner: String(idBanner) }, function (r) {
        if (r.__error) { mostrarError(r.__error); return; }
        document.getElementById('divAyuda').innerHTML = r.__PregFrecuente;
        var titulos = document.querySelectorAll('#divDetalleAyuda > h3');
        for (var i = 0; i < titulos.length; i++) {
            titulos[i].nextElementSibling.style.display = i === 0 ? 'block' : 'none';
            titulos[i].addEventListener('click', abrirTitulo);
        }
    });
}

function abrirTitulo() {
    var titulos = document.querySelectorAll('#divDetalleAyuda > h3');
    for (var i = 0; i < titulos.length; i++) {
        titulos[i].nextElementSibling.style.display = titulos[i] === this ? 'block' : 'none';
    }
}

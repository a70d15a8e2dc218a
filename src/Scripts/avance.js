// Progress pages (portada/AvanceAutoevaluacion.aspx, portada/AvancePortafolio.aspx): print the full report,
// save it as HTML and download the PDF, through the page methods of each page.
(function () {
    var ae = document.getElementById('TablaAvanceAE') !== null;
    var pagina = ae ? 'AvanceAutoevaluacion.aspx' : 'AvancePortafolio.aspx';
    var informe = pagina + (ae ? '/Informe_AvanceAE' : '/Informe_AvancePF');
    var sinInformacion = ae ? 'Aún no se ha ingresado información en su Autoevaluación.'
                            : 'Aún no se ha ingresado información al Portafolio.';
    var descarga = '../AplicacionesBosetToFileDownload.aspx';
    // Download types whose folders web.config sets: 2 = pathDescargar (HTML), 5 = AE PDF, 6 = PF PDF.
    var tipoHtml = '2', tipoPdf = ae ? '5' : '6';
    var estilo = '<style>.ResultadosTabla{border-collapse:collapse}' +
                 '.ResultadoDetalle{border:gray 1px solid;padding:3px}</style>';

    // Builds the full report (the page method keeps it in the session for GuardarHTML).
    function conInforme(listo, alFallar) {
        llamarMetodo(informe, {}, function (r) {
            if (r.__error) { mostrarError(r.__error); alFallar(); return; }
            if (!r.__body) { mostrarError(sinInformacion); alFallar(); return; }
            listo(r.__body);
        });
    }

    function imprimir() {
        var ventana = window.open('', '_blank');
        conInforme(function (html) {
            ventana.document.write('<html><head><meta charset="utf-8" /><title>' + document.title + '</title>' +
                estilo + '</head><body style="font-family: Arial, sans-serif;">' + html + '</body></html>');
            ventana.document.close();
            ventana.focus();
            ventana.print();
        }, function () { ventana.close(); });
    }

    function guardar() {
        conInforme(function () {
            llamarMetodo(pagina + '/GuardarHTML', {}, function (r) {
                if (r.__error) { mostrarError(r.__error); return; }
                descargarArchivo(descarga, {
                    Tipo: tipoHtml, NombreServidor: r.__NombreServidor,
                    NombreCliente: (ae ? 'AvanceAE_' : 'AvancePF_') + document.getElementById('Rut_Docente').value + '.html'
                });
            });
        }, function () { });
    }

    // The method waits for the conversion (up to about 20 seconds).
    function descargarPdf() {
        var boton = this, texto = boton.value;
        boton.disabled = true;
        boton.value = 'Generando PDF...';
        llamarMetodo(pagina + (ae ? '/descargaPDFAE' : '/descargaPDFPF'), {}, function (r) {
            boton.disabled = false;
            boton.value = texto;
            if (r.__error) { mostrarError(r.__error); return; }
            descargarArchivo(descarga, { Tipo: tipoPdf, NombreServidor: r.__NombreServidor, NombreCliente: r.__NombreServidor });
        });
    }

    alClic(ae ? 'Button1' : 'btnGuardar', guardar);
    alClic(ae ? 'Button2' : 'btnImprimir', imprimir);
    alClic('btnGuardar2', guardar);
    alClic('btnImprimir2', imprimir);
    alClic(ae ? 'Mostrar_Avance_PDF_AE' : 'Mostrar_Avance_PDF_PF', descargarPdf);
})();

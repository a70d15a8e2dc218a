<%@ Page Language="C#" AutoEventWireup="false" Inherits="PlataformaDocente.AplicacionesBosetToFileDownload" %>
<!DOCTYPE html>
<html lang="es">
<head><meta charset="utf-8" /><title>Descarga</title></head>
<body>
    <form id="formBosetToFileDownload"></form>
</body>
</html>

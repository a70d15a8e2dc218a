<%@ Page Language="C#" AutoEventWireup="false" Inherits="PlataformaDocente.cambiarcontrasena" %>
<!DOCTYPE html>
<html lang="es">
<head>
    <meta charset="utf-8" />
    <title>Plataforma Docente - Cambiar contraseña</title>
    <style>
        body { font-family: Arial, sans-serif; font-size: 10pt; background: #f2f2f2; }
        #contenedor { width: 460px; margin: 40px auto; background: #fff; padding: 20px; border: 1px solid #ccc; }
        #contenedor table { width: 100%; }
        #contenedor input[type=text], #contenedor input[type=password] { width: 95%; }
        #loginLabel { color: #a00; display: block; min-height: 1.2em; }
        #loginVersion { color: #888; font-size: 8pt; }
    </style>
</head>
<body>
    <form id="frmLogin" runat="server">
        <div id="contenedor">
            <h2>Plataforma Docente</h2>
            <table>
                <tr id="tr_banner2">
                    <td><div id="banner_cllamados"></div></td>
                </tr>
            </table>
            <table id="new_pass" runat="server">
                <tr><td colspan="2"><b>Cambio de contraseña</b></td></tr>
                <tr>
                    <td>RUT</td>
                    <td><input type="text" id="in_RUT" runat="server" /></td>
                </tr>
                <tr>
                    <td>Nombre</td>
                    <td><input type="text" id="in_NOMBRE" runat="server" /></td>
                </tr>
                <tr>
                    <td>Nueva contraseña</td>
                    <td><input type="password" id="in_CONTRASENA1" autocomplete="new-password" /></td>
                </tr>
                <tr>
                    <td>Reingrese la contraseña</td>
                    <td><input type="password" id="in_CONTRASENA2" autocomplete="new-password" /></td>
                </tr>
                <tr>
                    <td colspan="2"><span id="loginLabel"></span></td>
                </tr>
                <tr>
                    <td colspan="2">
                        <button type="button" id="btn_ACEPTAR">Aceptar</button>
                        <button type="button" id="btn_CANCELAR">Volver</button>
                    </td>
                </tr>
            </table>
            <table id="no_pass" runat="server">
                <tr><td>El link de recuperación de contraseña no es válido.</td></tr>
                <tr><td><a id="lnkVolver" href="inicio.aspx">Volver a la página de ingreso</a></td></tr>
            </table>
            <input type="hidden" id="aux" runat="server" />
            <input type="hidden" id="ap" runat="server" />
            <input type="hidden" id="correo" runat="server" />
            <input type="hidden" id="localurl" runat="server" />
            <span id="loginVersion"></span>
        </div>
    </form>
    <script src="Scripts/comun.js"></script>
    <script src="Scripts/cambiarcontrasena.js"></script>
</body>
</html>

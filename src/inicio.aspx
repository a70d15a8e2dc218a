<%@ Page Language="C#" AutoEventWireup="false" Inherits="PlataformaDocente.Login" %>
<!DOCTYPE html>
<html lang="es">
<head>
    <meta charset="utf-8" />
    <title>Plataforma Docente - Ingreso</title>
    <style>
        body { font-family: Arial, sans-serif; font-size: 10pt; background: #f2f2f2; }
        #contenedor { width: 420px; margin: 40px auto; background: #fff; padding: 20px; border: 1px solid #ccc; }
        #contenedor input[type=text], #contenedor input[type=password] { width: 95%; }
        #loginLabel { color: #a00; display: block; min-height: 1.2em; }
        #recupera { display: none; border-top: 1px solid #ccc; margin-top: 12px; padding-top: 8px; }
        #loginVersion { color: #888; font-size: 8pt; }
    </style>
</head>
<body>
    <form id="frmLogin" runat="server">
        <div id="contenedor">
            <h2>Plataforma Docente</h2>
            <table style="width: 100%">
                <tr id="tr_banner" runat="server">
                    <td><div id="banner_login" runat="server"></div></td>
                </tr>
                <tr id="tr_banner2" runat="server">
                    <td><div id="banner_cllamados" runat="server"></div></td>
                </tr>
            </table>
            <p>
                <label for="loginUser">RUT (ej.: 12.345.678-5)</label><br />
                <input type="text" id="loginUser" runat="server" autocomplete="username" />
            </p>
            <p>
                <label for="loginPassword">Contraseña</label><br />
                <input type="password" id="loginPassword" runat="server" autocomplete="current-password" />
            </p>
            <span id="loginLabel" runat="server"></span>
            <p>
                <button id="btnLogin" runat="server" onserverclick="btnLoginClick">Ingresar</button>
                <a href="#" id="lnkRecuperar">¿Olvidó su contraseña?</a>
            </p>
            <div id="recupera">
                <label id="Label1">Recuperar contraseña</label><br />
                <label id="Label2" for="txtLoginRecupera">Ingrese su RUT:</label>
                <input type="text" id="txtLoginRecupera" />
                <p>
                    <input type="button" id="btnVolver" value="Volver" />
                    <input type="button" id="btnConfirmar" value="Confirmar" />
                </p>
            </div>
            <input type="hidden" id="rut_valido" />
            <span id="loginVersion" runat="server"></span>
        </div>
    </form>
    <script src="Scripts/comun.js"></script>
    <script src="Scripts/inicio.js"></script>
</body>
</html>

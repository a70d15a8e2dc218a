<%@ Page Language="C#" AutoEventWireup="false" Inherits="PlataformaDocente.DocentePrimeraVez" %>
<!DOCTYPE html>
<html lang="es">
<head id="head">
    <meta charset="utf-8" />
    <title>Plataforma Docente - Datos del docente</title>
    <style>
        body { font-family: Arial, sans-serif; font-size: 10pt; background: #f2f2f2; }
        #contenedor { width: 820px; margin: 20px auto; background: #fff; padding: 20px; border: 1px solid #ccc; }
        #contenedor td { padding: 3px 6px; }
        #contenedor input[type=text], #contenedor input[type=password], #contenedor select { width: 260px; }
        #contenedor input[readonly] { background: #eee; }
    </style>
</head>
<body>
    <form id="formPrincipal" runat="server">
        <div id="contenedor">
            <img id="imgPortada" runat="server" alt="" />
            <div id="datos">
                <h3>Datos de inscripción</h3>
                <table>
                    <tr><td>Nombre</td><td><input type="text" id="nombre" runat="server" readonly="readonly" /></td></tr>
                    <tr><td>RUT</td><td><input type="text" id="rut" runat="server" readonly="readonly" style="width: 200px" />
                        - <input type="text" id="dv" runat="server" readonly="readonly" style="width: 30px" /></td></tr>
                    <tr><td>Inscripción</td><td><input type="text" id="nivel" runat="server" readonly="readonly" /></td></tr>
                    <tr><td>Establecimiento</td><td><input type="text" id="NomEstablecimiento" runat="server" readonly="readonly" /></td></tr>
                    <tr><td>RBD</td><td><input type="text" id="rbdEstablecimiento" runat="server" readonly="readonly" /></td></tr>
                    <tr><td>Dependencia</td><td><input type="text" id="dependencia" runat="server" readonly="readonly" /></td></tr>
                </table>
                <h3>Datos personales</h3>
                <table>
                    <tr><td>Contraseña</td><td><input type="password" id="password" runat="server" autocomplete="new-password" /></td></tr>
                    <tr><td>Reingrese la contraseña</td><td><input type="password" id="password_reingresado" runat="server" autocomplete="new-password" /></td></tr>
                    <tr><td>Correo electrónico</td><td><input type="text" id="email" runat="server" /></td></tr>
                    <tr><td>Reingrese el correo electrónico</td><td><input type="text" id="email_reingresado" runat="server" /></td></tr>
                    <tr><td>Dirección</td><td><input type="text" id="direccion" runat="server" /></td></tr>
                    <tr><td>Comuna</td><td><asp:DropDownList ID="Dd1_Comunas" runat="server"></asp:DropDownList></td></tr>
                    <tr><td>Teléfono</td><td><input type="text" id="numContac" runat="server" /></td></tr>
                    <tr><td>Teléfono 2</td><td><input type="text" id="numContac2" runat="server" /></td></tr>
                    <tr><td>Sexo</td><td>
                        <input type="radio" id="rdbHombre" name="sexo" value="rdbHombre" runat="server" /><label for="rdbHombre">Hombre</label>
                        <input type="radio" id="rdbMujer" name="sexo" value="rdbMujer" runat="server" /><label for="rdbMujer">Mujer</label>
                    </td></tr>
                    <tr><td>Año de nacimiento</td><td><select id="ANIO_NACIMIENTO" runat="server"></select></td></tr>
                </table>
                <p><button type="button" id="btnGrabarDown">Grabar</button></p>
            </div>
            <div id="importante"></div>
            <input type="hidden" id="MensajeError" runat="server" />
            <input type="hidden" id="pas" />
            <input type="hidden" id="primeraVez" runat="server" />
            <input type="hidden" id="idEvaluacion" runat="server" />
            <input type="hidden" id="FechaNacDocente" />
        </div>
    </form>
    <script src="../Scripts/comun.js"></script>
    <script src="../Scripts/DocentePrimeraVez.js"></script>
</body>
</html>

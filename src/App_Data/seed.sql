-- Seed data of the Plataforma Docente (T-SQL for SQL Server), run after schema.sql on an empty
-- database. Every user's password is clave123: PASSWORD = Base64(SHA-256(UTF-8 of 'clave123' & SALT)).
--
-- | RUT typed      | LOGIN    | profile | use                                                          |
-- | 12.345.678-5   | 12345678 | 8       | teacher A: EM / EAEMCN, MUN school, ID_ESTADO 2009; copy report rows |
-- | 11.111.111-1   | 11111111 | 8       | teacher B: EMTP, PS school (PSAD group), ID_ESTADO 2003      |
-- | 22.222.222-2   | 22222222 | 8       | teacher C: PRIMER_INGRESO 1, FECHA_VALIDACION NULL (first visit) |
-- | 33.333.333-3   | 33333333 | 8       | teacher D: password recovery / change (EMAIL set, FECHA_ULT_RESET NULL) |
-- | 44.444.444-4   | 44444444 | 8       | teacher E: ID_ESTADO 2001 (suspended)                        |
-- | 55.555.555-5   | 55555555 | 8       | teacher F: ID_ESTADO 2002 (exempt)                           |
-- | 66.666.666-6   | 66666666 | 8       | teacher G: ID_ESTADO 2008 (not current)                      |
-- | 77.777.777-7   | 77777777 | 8       | teacher H: nothing saved                                     |
-- | 9.999.999-3    | 9999999  | 500     | staff who may edit (Seleccionar)                             |
-- | 8.888.888-K    | 8888888  | 501     | staff who may only view                                      |
-- | 13.131.313-6   | 13131313 | 8       | second teacher of the copy report (answers of 2016-2018)     |

-- Periods, lookups, schools ---------------------------------------------------------------------

INSERT INTO BO_PERIODO (ID_PERIODO, ANO) VALUES (13, 2016);
INSERT INTO BO_PERIODO (ID_PERIODO, ANO) VALUES (14, 2017);
INSERT INTO BO_PERIODO (ID_PERIODO, ANO) VALUES (15, 2018);
INSERT INTO BO_PERIODO (ID_PERIODO, ANO) VALUES (16, 2019);

INSERT INTO BO_COMUNA (ID_COMUNA, NOMBRE) VALUES (13101, 'Santiago');
INSERT INTO BO_COMUNA (ID_COMUNA, NOMBRE) VALUES (13123, 'Providencia');
INSERT INTO BO_COMUNA (ID_COMUNA, NOMBRE) VALUES (5101, 'Valparaíso');
INSERT INTO BO_COMUNA (ID_COMUNA, NOMBRE) VALUES (8101, 'Concepción');
INSERT INTO BO_COMUNA (ID_COMUNA, NOMBRE) VALUES (9101, 'Temuco');

INSERT INTO BO_CATEGORIA2 (ID_CATEGORIA2, CODIGO, NOMBRE) VALUES (1, 'EM', 'Educación Media');
INSERT INTO BO_CATEGORIA2 (ID_CATEGORIA2, CODIGO, NOMBRE) VALUES (2, 'EMTP', 'Educación Media Técnico-Profesional');
INSERT INTO BO_CATEGORIA2 (ID_CATEGORIA2, CODIGO, NOMBRE) VALUES (3, 'PC', 'Educación Básica Primer Ciclo');
INSERT INTO BO_CATEGORIA2 (ID_CATEGORIA2, CODIGO, NOMBRE) VALUES (4, 'SC', 'Educación Básica Segundo Ciclo');
INSERT INTO BO_CATEGORIA2 (ID_CATEGORIA2, CODIGO, NOMBRE) VALUES (5, 'EP', 'Educación Parvularia');

INSERT INTO BO_CATEGORIA4 (ID_CATEGORIA4, CODIGO, NOMBRE) VALUES (1, 'EAEMCN', 'Ciencias Naturales (Educación de Adultos, Media)');
INSERT INTO BO_CATEGORIA4 (ID_CATEGORIA4, CODIGO, NOMBRE) VALUES (2, 'MAT', 'Matemática');
INSERT INTO BO_CATEGORIA4 (ID_CATEGORIA4, CODIGO, NOMBRE) VALUES (3, 'LEN', 'Lenguaje y Comunicación');
INSERT INTO BO_CATEGORIA4 (ID_CATEGORIA4, CODIGO, NOMBRE) VALUES (4, 'HIS', 'Historia, Geografía y Ciencias Sociales');
INSERT INTO BO_CATEGORIA4 (ID_CATEGORIA4, CODIGO, NOMBRE) VALUES (5, 'ADM', 'Administración');

INSERT INTO BO_ESTABLECIMIENTO (ID_ESTABLECIMIENTO, NOMBRE, RBD, ID_COMUNA, DEPENDENCIA) VALUES (1, 'Liceo Municipal Los Aromos', '10234', 13101, 'MUN');
INSERT INTO BO_ESTABLECIMIENTO (ID_ESTABLECIMIENTO, NOMBRE, RBD, ID_COMUNA, DEPENDENCIA) VALUES (2, 'Escuela Municipal Villa Esperanza', '10567', 5101, 'MUN');
INSERT INTO BO_ESTABLECIMIENTO (ID_ESTABLECIMIENTO, NOMBRE, RBD, ID_COMUNA, DEPENDENCIA) VALUES (3, 'Colegio Particular Subvencionado San Andrés', '24890', 13123, 'PS');
GO

-- Users (password clave123) and their teacher rows -------------------------------------------

SET IDENTITY_INSERT BO_USUARIO ON;
INSERT INTO BO_USUARIO (ID_USUARIO, LOGIN, PASSWORD, SALT, EMAIL, NOMBRES, APELLIDOS, ID_PERFIL, ACTIVO, PRIMER_INGRESO, FECHA_ULT_RESET, FECHA_VALIDACION) VALUES (1, '12345678', 'vu5r74LWDSVQFuH3URJIyY7IEK1ny8TPF0EbeTzTB84=', 'yqLahc1rfPXegAoyFwiE3A==', 'ana.perez@example.com', 'Ana', 'Pérez Soto', 8, 1, 0, NULL, '2026-03-02T10:00:00');
INSERT INTO BO_USUARIO (ID_USUARIO, LOGIN, PASSWORD, SALT, EMAIL, NOMBRES, APELLIDOS, ID_PERFIL, ACTIVO, PRIMER_INGRESO, FECHA_ULT_RESET, FECHA_VALIDACION) VALUES (2, '11111111', 'LqzF/J+ARPiH6qo58atcTYDtPWp4NefpP0vezKVHXUQ=', 'eNRFw/O1DrCm59v3HxfgMQ==', 'bernardo.munoz@example.com', 'Bernardo', 'Muñoz Lagos', 8, 1, 0, NULL, '2026-03-02T10:00:00');
INSERT INTO BO_USUARIO (ID_USUARIO, LOGIN, PASSWORD, SALT, EMAIL, NOMBRES, APELLIDOS, ID_PERFIL, ACTIVO, PRIMER_INGRESO, FECHA_ULT_RESET, FECHA_VALIDACION) VALUES (3, '22222222', 'GEp3qjNPc8GBM/KFDwxYNRjvRrMTmibHkuiSZaKP3cU=', '2WnMPepu2vhNvDNVJaVgXg==', 'carla.gonzalez@example.com', 'Carla', 'González Vera', 8, 1, 1, NULL, NULL);
INSERT INTO BO_USUARIO (ID_USUARIO, LOGIN, PASSWORD, SALT, EMAIL, NOMBRES, APELLIDOS, ID_PERFIL, ACTIVO, PRIMER_INGRESO, FECHA_ULT_RESET, FECHA_VALIDACION) VALUES (4, '33333333', 'nsyfvpiIh7dDUBzdiVVy+hNNxSFavwc04UpatTZZ+Go=', 'WMN5hIRSMFlEWrM3ejvS1w==', 'daniel.contreras@example.com', 'Daniel', 'Contreras Ríos', 8, 1, 0, NULL, '2026-03-02T10:00:00');
INSERT INTO BO_USUARIO (ID_USUARIO, LOGIN, PASSWORD, SALT, EMAIL, NOMBRES, APELLIDOS, ID_PERFIL, ACTIVO, PRIMER_INGRESO, FECHA_ULT_RESET, FECHA_VALIDACION) VALUES (5, '44444444', 'etJIlydCOofDGdqK7ZpQOnhwZeVF6jz9orHRfYbrcAo=', 'yCQC1iHvmb+7lC0qRDvWEw==', 'elena.silva@example.com', 'Elena', 'Silva Mora', 8, 1, 0, NULL, '2026-03-02T10:00:00');
INSERT INTO BO_USUARIO (ID_USUARIO, LOGIN, PASSWORD, SALT, EMAIL, NOMBRES, APELLIDOS, ID_PERFIL, ACTIVO, PRIMER_INGRESO, FECHA_ULT_RESET, FECHA_VALIDACION) VALUES (6, '55555555', 'baHQxrTRYjBulaOO3lA2+ht5Fxz3CWlSSFwt8FfHWdw=', 'WXSvg0pVjGqHvrFiLOTFGw==', 'felipe.castro@example.com', 'Felipe', 'Castro Núñez', 8, 1, 0, NULL, '2026-03-02T10:00:00');
INSERT INTO BO_USUARIO (ID_USUARIO, LOGIN, PASSWORD, SALT, EMAIL, NOMBRES, APELLIDOS, ID_PERFIL, ACTIVO, PRIMER_INGRESO, FECHA_ULT_RESET, FECHA_VALIDACION) VALUES (7, '66666666', '4KNaBa3jOueFnPccrKhD55i3bbwXN+SY2E0E+0G19qs=', '/Nwq9Fb7gz90FcY9a6OlBg==', 'gabriela.torres@example.com', 'Gabriela', 'Torres Díaz', 8, 1, 0, NULL, '2026-03-02T10:00:00');
INSERT INTO BO_USUARIO (ID_USUARIO, LOGIN, PASSWORD, SALT, EMAIL, NOMBRES, APELLIDOS, ID_PERFIL, ACTIVO, PRIMER_INGRESO, FECHA_ULT_RESET, FECHA_VALIDACION) VALUES (8, '77777777', 'czrJsXZeqfxZw0DJJi6CyfNXpgMk5jqUozu0z5b4OCQ=', '7XE7Rnv8imdR6iWFFARMSw==', 'hector.rojas@example.com', 'Héctor', 'Rojas Paredes', 8, 1, 0, NULL, '2026-03-02T10:00:00');
INSERT INTO BO_USUARIO (ID_USUARIO, LOGIN, PASSWORD, SALT, EMAIL, NOMBRES, APELLIDOS, ID_PERFIL, ACTIVO, PRIMER_INGRESO, FECHA_ULT_RESET, FECHA_VALIDACION) VALUES (9, '13131313', 'cxtRm4qeubiihrxH8P05VU5JLB4yh6TXR7X0SYbFeNI=', 'KXjGylBsgpcWVWZcdmgZiw==', 'ximena.araya@example.com', 'Ximena', 'Araya Campos', 8, 1, 0, NULL, '2026-03-02T10:00:00');
INSERT INTO BO_USUARIO (ID_USUARIO, LOGIN, PASSWORD, SALT, EMAIL, NOMBRES, APELLIDOS, ID_PERFIL, ACTIVO, PRIMER_INGRESO, FECHA_ULT_RESET, FECHA_VALIDACION) VALUES (10, '9999999', '7WnS+mmVQGg7AWncghsrducfnklBoGrmONkCLrwabuA=', 'wymxmCQcV6uczBhH3N3pHQ==', 'sofia.valdes@example.com', 'Sofía', 'Valdés Ortiz', 500, 1, 0, NULL, '2026-03-02T10:00:00');
INSERT INTO BO_USUARIO (ID_USUARIO, LOGIN, PASSWORD, SALT, EMAIL, NOMBRES, APELLIDOS, ID_PERFIL, ACTIVO, PRIMER_INGRESO, FECHA_ULT_RESET, FECHA_VALIDACION) VALUES (11, '8888888', '3MAJzk0lAf8zGRsfolV8o7+i3Felf2o2C1KCSou7CZk=', '7zVTBT6hMxYeva2m5JMDZw==', 'tomas.reyes@example.com', 'Tomás', 'Reyes Fuentes', 501, 1, 0, NULL, '2026-03-02T10:00:00');
SET IDENTITY_INSERT BO_USUARIO OFF;
GO

SET IDENTITY_INSERT BO_DOCENTE ON;
INSERT INTO BO_DOCENTE (ID_DOCENTE, RUT, DV, NOMBRES, APELLIDO_PATERNO, APELLIDO_MATERNO, TIPO_ACCESO, ID_USUARIO, ANIO_NACIMIENTO, SEXO, EMAIL, TELEFONO, TELEFONO2, DIRECCION, ID_COMUNA, FECHA_ACTUALIZACION) VALUES (1, 12345678, '5', 'Ana', 'Pérez', 'Soto', NULL, 1, 1980, 'F', 'ana.perez@example.com', '+56 9 1234 5678', '', 'Calle Los Olmos 101', 13101, '2026-03-02T10:00:00');
INSERT INTO BO_DOCENTE (ID_DOCENTE, RUT, DV, NOMBRES, APELLIDO_PATERNO, APELLIDO_MATERNO, TIPO_ACCESO, ID_USUARIO, ANIO_NACIMIENTO, SEXO, EMAIL, TELEFONO, TELEFONO2, DIRECCION, ID_COMUNA, FECHA_ACTUALIZACION) VALUES (2, 11111111, '1', 'Bernardo', 'Muñoz', 'Lagos', NULL, 2, 1975, 'M', 'bernardo.munoz@example.com', '+56 9 1111 1111', '', 'Calle Los Olmos 102', 13123, '2026-03-02T10:00:00');
INSERT INTO BO_DOCENTE (ID_DOCENTE, RUT, DV, NOMBRES, APELLIDO_PATERNO, APELLIDO_MATERNO, TIPO_ACCESO, ID_USUARIO, ANIO_NACIMIENTO, SEXO, EMAIL, TELEFONO, TELEFONO2, DIRECCION, ID_COMUNA, FECHA_ACTUALIZACION) VALUES (3, 22222222, '2', 'Carla', 'González', 'Vera', NULL, 3, 1988, 'F', 'carla.gonzalez@example.com', '+56 9 2222 2222', '', 'Calle Los Olmos 103', 5101, '2026-03-02T10:00:00');
INSERT INTO BO_DOCENTE (ID_DOCENTE, RUT, DV, NOMBRES, APELLIDO_PATERNO, APELLIDO_MATERNO, TIPO_ACCESO, ID_USUARIO, ANIO_NACIMIENTO, SEXO, EMAIL, TELEFONO, TELEFONO2, DIRECCION, ID_COMUNA, FECHA_ACTUALIZACION) VALUES (4, 33333333, '3', 'Daniel', 'Contreras', 'Ríos', NULL, 4, 1983, 'M', 'daniel.contreras@example.com', '+56 9 3333 3333', '', 'Calle Los Olmos 104', 8101, '2026-03-02T10:00:00');
INSERT INTO BO_DOCENTE (ID_DOCENTE, RUT, DV, NOMBRES, APELLIDO_PATERNO, APELLIDO_MATERNO, TIPO_ACCESO, ID_USUARIO, ANIO_NACIMIENTO, SEXO, EMAIL, TELEFONO, TELEFONO2, DIRECCION, ID_COMUNA, FECHA_ACTUALIZACION) VALUES (5, 44444444, '4', 'Elena', 'Silva', 'Mora', NULL, 5, 1979, 'F', 'elena.silva@example.com', '+56 9 4444 4444', '', 'Calle Los Olmos 105', 13101, '2026-03-02T10:00:00');
INSERT INTO BO_DOCENTE (ID_DOCENTE, RUT, DV, NOMBRES, APELLIDO_PATERNO, APELLIDO_MATERNO, TIPO_ACCESO, ID_USUARIO, ANIO_NACIMIENTO, SEXO, EMAIL, TELEFONO, TELEFONO2, DIRECCION, ID_COMUNA, FECHA_ACTUALIZACION) VALUES (6, 55555555, '5', 'Felipe', 'Castro', 'Núñez', NULL, 6, 1970, 'M', 'felipe.castro@example.com', '+56 9 5555 5555', '', 'Calle Los Olmos 106', 9101, '2026-03-02T10:00:00');
INSERT INTO BO_DOCENTE (ID_DOCENTE, RUT, DV, NOMBRES, APELLIDO_PATERNO, APELLIDO_MATERNO, TIPO_ACCESO, ID_USUARIO, ANIO_NACIMIENTO, SEXO, EMAIL, TELEFONO, TELEFONO2, DIRECCION, ID_COMUNA, FECHA_ACTUALIZACION) VALUES (7, 66666666, '6', 'Gabriela', 'Torres', 'Díaz', NULL, 7, 1985, 'F', 'gabriela.torres@example.com', '+56 9 6666 6666', '', 'Calle Los Olmos 107', 13101, '2026-03-02T10:00:00');
INSERT INTO BO_DOCENTE (ID_DOCENTE, RUT, DV, NOMBRES, APELLIDO_PATERNO, APELLIDO_MATERNO, TIPO_ACCESO, ID_USUARIO, ANIO_NACIMIENTO, SEXO, EMAIL, TELEFONO, TELEFONO2, DIRECCION, ID_COMUNA, FECHA_ACTUALIZACION) VALUES (8, 77777777, '7', 'Héctor', 'Rojas', 'Paredes', NULL, 8, 1990, 'M', 'hector.rojas@example.com', '+56 9 7777 7777', '', 'Calle Los Olmos 108', 5101, '2026-03-02T10:00:00');
INSERT INTO BO_DOCENTE (ID_DOCENTE, RUT, DV, NOMBRES, APELLIDO_PATERNO, APELLIDO_MATERNO, TIPO_ACCESO, ID_USUARIO, ANIO_NACIMIENTO, SEXO, EMAIL, TELEFONO, TELEFONO2, DIRECCION, ID_COMUNA, FECHA_ACTUALIZACION) VALUES (9, 13131313, '6', 'Ximena', 'Araya', 'Campos', NULL, 9, 1978, 'F', 'ximena.araya@example.com', '+56 9 1313 1313', '', 'Calle Los Olmos 109', 5101, '2026-03-02T10:00:00');
SET IDENTITY_INSERT BO_DOCENTE OFF;
GO

-- Evaluations: one per teacher in period 16 (ids 1..9 = teachers A..H and 13.131.313-6), and the
-- second copy-report teacher's evaluations of 2016, 2017 and 2018 (ids 10, 11, 12)

SET IDENTITY_INSERT BO_EVALUACION_DOCENTE ON;
INSERT INTO BO_EVALUACION_DOCENTE (ID_EVALUACION, ID_PERIODO, ID_DOCENTE, ID_CATEGORIA2, ID_CATEGORIA4, ID_ESTABLECIMIENTO, ID_ESTADO, ART_70, PRIMER_INGRESO_MOD, AUTORIZA_USO_DATOS, FECHA_AUTORIZA_USO_DATOS, FECHA_ACTUALIZACION, ID_USR_ACTUALIZACION) VALUES (1, 16, 1, 1, 1, 1, 2009, 0, 0, 0, NULL, NULL, NULL);
INSERT INTO BO_EVALUACION_DOCENTE (ID_EVALUACION, ID_PERIODO, ID_DOCENTE, ID_CATEGORIA2, ID_CATEGORIA4, ID_ESTABLECIMIENTO, ID_ESTADO, ART_70, PRIMER_INGRESO_MOD, AUTORIZA_USO_DATOS, FECHA_AUTORIZA_USO_DATOS, FECHA_ACTUALIZACION, ID_USR_ACTUALIZACION) VALUES (2, 16, 2, 2, 5, 3, 2003, 0, 0, 0, NULL, NULL, NULL);
INSERT INTO BO_EVALUACION_DOCENTE (ID_EVALUACION, ID_PERIODO, ID_DOCENTE, ID_CATEGORIA2, ID_CATEGORIA4, ID_ESTABLECIMIENTO, ID_ESTADO, ART_70, PRIMER_INGRESO_MOD, AUTORIZA_USO_DATOS, FECHA_AUTORIZA_USO_DATOS, FECHA_ACTUALIZACION, ID_USR_ACTUALIZACION) VALUES (3, 16, 3, 1, 2, 2, 2003, 0, 0, 0, NULL, NULL, NULL);
INSERT INTO BO_EVALUACION_DOCENTE (ID_EVALUACION, ID_PERIODO, ID_DOCENTE, ID_CATEGORIA2, ID_CATEGORIA4, ID_ESTABLECIMIENTO, ID_ESTADO, ART_70, PRIMER_INGRESO_MOD, AUTORIZA_USO_DATOS, FECHA_AUTORIZA_USO_DATOS, FECHA_ACTUALIZACION, ID_USR_ACTUALIZACION) VALUES (4, 16, 4, 3, 3, 1, 2003, 0, 0, 0, NULL, NULL, NULL);
INSERT INTO BO_EVALUACION_DOCENTE (ID_EVALUACION, ID_PERIODO, ID_DOCENTE, ID_CATEGORIA2, ID_CATEGORIA4, ID_ESTABLECIMIENTO, ID_ESTADO, ART_70, PRIMER_INGRESO_MOD, AUTORIZA_USO_DATOS, FECHA_AUTORIZA_USO_DATOS, FECHA_ACTUALIZACION, ID_USR_ACTUALIZACION) VALUES (5, 16, 5, 1, 2, 1, 2001, 0, 0, 0, NULL, NULL, NULL);
INSERT INTO BO_EVALUACION_DOCENTE (ID_EVALUACION, ID_PERIODO, ID_DOCENTE, ID_CATEGORIA2, ID_CATEGORIA4, ID_ESTABLECIMIENTO, ID_ESTADO, ART_70, PRIMER_INGRESO_MOD, AUTORIZA_USO_DATOS, FECHA_AUTORIZA_USO_DATOS, FECHA_ACTUALIZACION, ID_USR_ACTUALIZACION) VALUES (6, 16, 6, 1, 3, 2, 2002, 0, 0, 0, NULL, NULL, NULL);
INSERT INTO BO_EVALUACION_DOCENTE (ID_EVALUACION, ID_PERIODO, ID_DOCENTE, ID_CATEGORIA2, ID_CATEGORIA4, ID_ESTABLECIMIENTO, ID_ESTADO, ART_70, PRIMER_INGRESO_MOD, AUTORIZA_USO_DATOS, FECHA_AUTORIZA_USO_DATOS, FECHA_ACTUALIZACION, ID_USR_ACTUALIZACION) VALUES (7, 16, 7, 4, 4, 1, 2008, 0, 0, 0, NULL, NULL, NULL);
INSERT INTO BO_EVALUACION_DOCENTE (ID_EVALUACION, ID_PERIODO, ID_DOCENTE, ID_CATEGORIA2, ID_CATEGORIA4, ID_ESTABLECIMIENTO, ID_ESTADO, ART_70, PRIMER_INGRESO_MOD, AUTORIZA_USO_DATOS, FECHA_AUTORIZA_USO_DATOS, FECHA_ACTUALIZACION, ID_USR_ACTUALIZACION) VALUES (8, 16, 8, 1, 4, 2, 2003, 0, 0, 0, NULL, NULL, NULL);
INSERT INTO BO_EVALUACION_DOCENTE (ID_EVALUACION, ID_PERIODO, ID_DOCENTE, ID_CATEGORIA2, ID_CATEGORIA4, ID_ESTABLECIMIENTO, ID_ESTADO, ART_70, PRIMER_INGRESO_MOD, AUTORIZA_USO_DATOS, FECHA_AUTORIZA_USO_DATOS, FECHA_ACTUALIZACION, ID_USR_ACTUALIZACION) VALUES (9, 16, 9, 1, 1, 2, 2003, 0, 0, 0, NULL, NULL, NULL);
INSERT INTO BO_EVALUACION_DOCENTE (ID_EVALUACION, ID_PERIODO, ID_DOCENTE, ID_CATEGORIA2, ID_CATEGORIA4, ID_ESTABLECIMIENTO, ID_ESTADO, ART_70, PRIMER_INGRESO_MOD, AUTORIZA_USO_DATOS, FECHA_AUTORIZA_USO_DATOS, FECHA_ACTUALIZACION, ID_USR_ACTUALIZACION) VALUES (10, 13, 9, 1, 1, 2, 2003, 0, 0, 0, NULL, NULL, NULL);
INSERT INTO BO_EVALUACION_DOCENTE (ID_EVALUACION, ID_PERIODO, ID_DOCENTE, ID_CATEGORIA2, ID_CATEGORIA4, ID_ESTABLECIMIENTO, ID_ESTADO, ART_70, PRIMER_INGRESO_MOD, AUTORIZA_USO_DATOS, FECHA_AUTORIZA_USO_DATOS, FECHA_ACTUALIZACION, ID_USR_ACTUALIZACION) VALUES (11, 14, 9, 1, 1, 2, 2003, 0, 0, 0, NULL, NULL, NULL);
INSERT INTO BO_EVALUACION_DOCENTE (ID_EVALUACION, ID_PERIODO, ID_DOCENTE, ID_CATEGORIA2, ID_CATEGORIA4, ID_ESTABLECIMIENTO, ID_ESTADO, ART_70, PRIMER_INGRESO_MOD, AUTORIZA_USO_DATOS, FECHA_AUTORIZA_USO_DATOS, FECHA_ACTUALIZACION, ID_USR_ACTUALIZACION) VALUES (12, 15, 9, 1, 1, 2, 2003, 0, 0, 0, NULL, NULL, NULL);
SET IDENTITY_INSERT BO_EVALUACION_DOCENTE OFF;
GO

-- Settings (today's openings in the past, closings in the future) ------------------------------

INSERT INTO bo_parametros (PARAMETRO, VALOR) VALUES ('FECHA_INICIO_SESION_DOCENTE', '01/01/2026');
INSERT INTO bo_parametros (PARAMETRO, VALOR) VALUES ('APERTURA_ELABORACION_AE', '01/01/2026');
INSERT INTO bo_parametros (PARAMETRO, VALOR) VALUES ('APERTURA_ELABORACION_PF', '01/01/2026');
INSERT INTO bo_parametros (PARAMETRO, VALOR) VALUES ('CIERRE_AUTOEVALUACION', '31/12/2030');
INSERT INTO bo_parametros (PARAMETRO, VALOR) VALUES ('CIERRE_PORTAFOLIO', '31/12/2030');
INSERT INTO bo_parametros (PARAMETRO, VALOR) VALUES ('CIERRE_SESSION_DOCENTE', '31/12/2030');
INSERT INTO bo_parametros (PARAMETRO, VALOR) VALUES ('APERTURA_AUTORIZACION', '01/01/2026');
INSERT INTO bo_parametros (PARAMETRO, VALOR) VALUES ('CIERRE_AUTORIZACION', '31/12/2030');
INSERT INTO bo_parametros (PARAMETRO, VALOR) VALUES ('FECHA_HABILITACION_MANUALES', '01/01/2026');
INSERT INTO bo_parametros (PARAMETRO, VALOR) VALUES ('MUESTRA_INFORME_COPIA', '1');
INSERT INTO bo_parametros (PARAMETRO, VALOR) VALUES ('MUESTRA_INFORME_COPIAPSAD', '1');
INSERT INTO bo_parametros (PARAMETRO, VALOR) VALUES ('HABILITAR DESCARGA PDF AUTOEVALUACION', '1');
INSERT INTO bo_parametros (PARAMETRO, VALOR) VALUES ('HABILITAR DESCARGA PDF PORTAFOLIO', '1');
GO

-- Banners (profile 8): SEQ 1 and 4 on the sign-in page, SEQ 2 (per school group), 3 and 4 on Home

INSERT INTO FO_BANNER (ID_PERFIL, SEQ, DEPENDENCIA, CONTENIDO, ACTIVO) VALUES (8, 1, '', '<p><b>Bienvenido/a a la Plataforma Docente.</b> Ingrese con su RUT y su contraseña para elaborar su Autoevaluación y su Portafolio 2019.</p>', 1);
INSERT INTO FO_BANNER (ID_PERFIL, SEQ, DEPENDENCIA, CONTENIDO, ACTIVO) VALUES (8, 4, '', '<p>Mesa de ayuda: escriba a <a href="mailto:ayuda@example.com">ayuda@example.com</a> de lunes a viernes, de 9:00 a 18:00 horas.</p>', 1);
INSERT INTO FO_BANNER (ID_PERFIL, SEQ, DEPENDENCIA, CONTENIDO, ACTIVO) VALUES (8, 2, 'MUN', '<p>Docentes de establecimientos municipales: revise en Ayuda el borrador del Portafolio y los manuales de su nivel.</p>', 1);
INSERT INTO FO_BANNER (ID_PERFIL, SEQ, DEPENDENCIA, CONTENIDO, ACTIVO) VALUES (8, 2, 'PSAD', '<p>Docentes de establecimientos particulares subvencionados y de administración delegada: revise en Ayuda el borrador del Portafolio y los manuales de su nivel.</p>', 1);
INSERT INTO FO_BANNER (ID_PERFIL, SEQ, DEPENDENCIA, CONTENIDO, ACTIVO) VALUES (8, 2, 'SLE', '<p>Docentes de Servicios Locales de Educación: revise en Ayuda el borrador del Portafolio y los manuales de su nivel.</p>', 1);
INSERT INTO FO_BANNER (ID_PERFIL, SEQ, DEPENDENCIA, CONTENIDO, ACTIVO) VALUES (8, 3, '', '<p>Recuerde guardar sus respuestas con frecuencia. El avance de cada módulo se muestra en Ver avance.</p>', 1);
GO

-- Help menu (Ayuda): modules, their applications, and the entries of each application

INSERT INTO FO_BANNER_MENU (ID_BANNER, ID_BANNER_PADRE, SEQ, TITULO, DETALLE, DEPENDENCIA) VALUES (1, NULL, 1, 'Portafolio', NULL, '');
INSERT INTO FO_BANNER_MENU (ID_BANNER, ID_BANNER_PADRE, SEQ, TITULO, DETALLE, DEPENDENCIA) VALUES (2, NULL, 2, 'Autoevaluación', NULL, '');
INSERT INTO FO_BANNER_MENU (ID_BANNER, ID_BANNER_PADRE, SEQ, TITULO, DETALLE, DEPENDENCIA) VALUES (11, 1, 1, 'Preguntas frecuentes', NULL, '');
INSERT INTO FO_BANNER_MENU (ID_BANNER, ID_BANNER_PADRE, SEQ, TITULO, DETALLE, DEPENDENCIA) VALUES (12, 1, 2, 'Descargas', NULL, '');
INSERT INTO FO_BANNER_MENU (ID_BANNER, ID_BANNER_PADRE, SEQ, TITULO, DETALLE, DEPENDENCIA) VALUES (21, 2, 1, 'Cómo completar la Autoevaluación', NULL, '');
INSERT INTO FO_BANNER_MENU (ID_BANNER, ID_BANNER_PADRE, SEQ, TITULO, DETALLE, DEPENDENCIA) VALUES (111, 11, 1, '¿Cómo guardo mis respuestas?', 'Cada tarea tiene un botón Guardar. Sus respuestas quedan registradas al presionarlo y puede volver a editarlas hasta el cierre del Portafolio.', '');
INSERT INTO FO_BANNER_MENU (ID_BANNER, ID_BANNER_PADRE, SEQ, TITULO, DETALLE, DEPENDENCIA) VALUES (112, 11, 2, '¿Qué archivos puedo adjuntar?', 'En las tareas que lo piden puede adjuntar documentos Word, PDF o imágenes. Revise el tamaño máximo indicado en cada tarea.', '');
INSERT INTO FO_BANNER_MENU (ID_BANNER, ID_BANNER_PADRE, SEQ, TITULO, DETALLE, DEPENDENCIA) VALUES (121, 12, 1, 'Borrador Word', 'Puede trabajar sin conexión en el borrador del Portafolio y luego copiar sus respuestas en la plataforma: <a href="javascript:descargarArchivo(''../AplicacionesBosetToFileDownload.aspx'',{Tipo:''1'',NombreServidor:''@borrador_word'',NombreCliente:''@borrador_word''})">@borrador_word</a>', '');
INSERT INTO FO_BANNER_MENU (ID_BANNER, ID_BANNER_PADRE, SEQ, TITULO, DETALLE, DEPENDENCIA) VALUES (122, 12, 2, 'Descargar Formulario de Autorización Uso y Almacenamiento de Datos 2019', 'Descargue el formulario, fírmelo y entréguelo en su establecimiento: <a href="javascript:descargarArchivo(''../AplicacionesBosetToFileDownload.aspx'',{Tipo:''1'',NombreServidor:''@autorizacion_pdf'',NombreCliente:''@autorizacion_pdf''})">@autorizacion_pdf</a>', '');
INSERT INTO FO_BANNER_MENU (ID_BANNER, ID_BANNER_PADRE, SEQ, TITULO, DETALLE, DEPENDENCIA) VALUES (123, 12, 3, 'Manual para establecimientos municipales', 'El manual del Portafolio para docentes de establecimientos municipales está disponible en la página de inicio, en Descargar manuales.', 'MUN');
INSERT INTO FO_BANNER_MENU (ID_BANNER, ID_BANNER_PADRE, SEQ, TITULO, DETALLE, DEPENDENCIA) VALUES (124, 12, 4, 'Manual para establecimientos particulares subvencionados', 'El manual del Portafolio para docentes de establecimientos particulares subvencionados y de administración delegada está disponible en la página de inicio, en Descargar manuales.', 'PSAD');
INSERT INTO FO_BANNER_MENU (ID_BANNER, ID_BANNER_PADRE, SEQ, TITULO, DETALLE, DEPENDENCIA) VALUES (211, 21, 1, '¿Qué significan los niveles de desempeño?', 'Para cada pregunta marque los indicadores que describen su práctica y elija el nivel: Insatisfactorio, Básico, Competente o Destacado.', '');
INSERT INTO FO_BANNER_MENU (ID_BANNER, ID_BANNER_PADRE, SEQ, TITULO, DETALLE, DEPENDENCIA) VALUES (212, 21, 2, '¿Puedo cambiar mis respuestas?', 'Sí, hasta la fecha de cierre de la Autoevaluación.', '');
GO

-- Copy report (Informe comparativo) for teacher A (12.345.678-5) -------------------------------
-- Answers of teacher 13.131.313-6 in 2016, 2017 and 2018 (evaluations 10, 11, 12)

INSERT INTO PD_T2 (ID_EVALUACION, ES_DOCENTE, FECHA_CREACION, FECHA_ACTUALIZACION, ID_USR_ACTUALIZACION, T2_TIPO_EVALUACION, T2_ANALISIS_RESULT, T2_DESAF_ESTRATEG) VALUES (10, 1, '2016-09-15T12:00:00', '2016-09-15T12:00:00', 9, '', 'Los resultados muestran que la mayoría de los estudiantes logró identificar las variables del experimento, aunque un grupo tuvo dificultades para interpretar los gráficos con los datos obtenidos.', 'Mejorar la formulación de hipótesis mediante ejemplos cotidianos.');
INSERT INTO PD_T3 (ID_EVALUACION, ES_DOCENTE, FECHA_CREACION, FECHA_ACTUALIZACION, ID_USR_ACTUALIZACION, T3_CARACT_ALUMNOS, T3_CONTEX_ERROR, T3_DESCRIP_ERROR, T3_RETRO_ERROR) VALUES (10, 1, '2016-09-15T12:00:00', '2016-09-15T12:00:00', 9, 'Un curso pequeño y participativo.', 'En una actividad grupal sobre el ciclo del agua.', 'Confundieron evaporación con ebullición.', 'Calentamos agua a distintas temperaturas y registramos lo observado.');
INSERT INTO PD_T5 (ID_EVALUACION, ES_DOCENTE, FECHA_CREACION, FECHA_ACTUALIZACION, ID_USR_ACTUALIZACION, T5_OPCION_M3, T5_TC_BALANCE) VALUES (10, 1, '2016-09-15T12:00:00', '2016-09-15T12:00:00', 9, 'S', 'Las reuniones de reflexión pedagógica fueron un espacio útil para revisar la evaluación.');
INSERT INTO PD_T2 (ID_EVALUACION, ES_DOCENTE, FECHA_CREACION, FECHA_ACTUALIZACION, ID_USR_ACTUALIZACION, T2_TIPO_EVALUACION, T2_ANALISIS_RESULT, T2_DESAF_ESTRATEG) VALUES (11, 1, '2017-09-15T12:00:00', '2017-09-15T12:00:00', 9, '', 'La prueba mostró un buen dominio de los conceptos de célula y tejido.', 'Profundizar en la relación entre órganos y sistemas con modelos concretos.');
INSERT INTO PD_T3 (ID_EVALUACION, ES_DOCENTE, FECHA_CREACION, FECHA_ACTUALIZACION, ID_USR_ACTUALIZACION, T3_CARACT_ALUMNOS, T3_CONTEX_ERROR, T3_DESCRIP_ERROR, T3_RETRO_ERROR) VALUES (11, 1, '2017-09-15T12:00:00', '2017-09-15T12:00:00', 9, 'El curso tiene 30 estudiantes con intereses diversos; varios trabajan durante el día, por lo que valoran las actividades concretas y aplicadas a su vida cotidiana.', 'El error surgió en una clase de laboratorio.', 'Los estudiantes creían que las plantas obtienen su alimento del suelo.', 'Pedí a los estudiantes separar los componentes por evaporación y comparar lo observado con su predicción inicial, lo que les permitió corregir su idea.');
INSERT INTO PD_T5 (ID_EVALUACION, ES_DOCENTE, FECHA_CREACION, FECHA_ACTUALIZACION, ID_USR_ACTUALIZACION, T5_OPCION_M3, T5_TC_BALANCE) VALUES (11, 1, '2017-09-15T12:00:00', '2017-09-15T12:00:00', 9, 'S', 'Compartimos planificaciones en el departamento de ciencias.');
INSERT INTO PD_T2 (ID_EVALUACION, ES_DOCENTE, FECHA_CREACION, FECHA_ACTUALIZACION, ID_USR_ACTUALIZACION, T2_TIPO_EVALUACION, T2_ANALISIS_RESULT, T2_DESAF_ESTRATEG) VALUES (12, 1, '2018-09-15T12:00:00', '2018-09-15T12:00:00', 9, '', 'Los resultados muestran que la mayoría de los estudiantes logró identificar las variables del experimento, pero un grupo tuvo dificultades para interpretar los gráficos de los datos obtenidos.', 'El principal desafío es reforzar la lectura de gráficos; para esto usaré guías breves de práctica y trabajo en parejas al comienzo de cada clase.');
INSERT INTO PD_T3 (ID_EVALUACION, ES_DOCENTE, FECHA_CREACION, FECHA_ACTUALIZACION, ID_USR_ACTUALIZACION, T3_CARACT_ALUMNOS, T3_CONTEX_ERROR, T3_DESCRIP_ERROR, T3_RETRO_ERROR) VALUES (12, 1, '2018-09-15T12:00:00', '2018-09-15T12:00:00', 9, 'Mis estudiantes son adultos que retoman sus estudios y prefieren explicaciones paso a paso.', 'Durante una evaluación formativa sobre fuerzas.', 'Algunos estudiantes pensaron que un objeto en reposo no recibe fuerzas.', 'Usamos un dinamómetro para medir las fuerzas sobre un objeto en reposo y discutimos el resultado.');
INSERT INTO PD_T5 (ID_EVALUACION, ES_DOCENTE, FECHA_CREACION, FECHA_ACTUALIZACION, ID_USR_ACTUALIZACION, T5_OPCION_M3, T5_TC_BALANCE) VALUES (12, 1, '2018-09-15T12:00:00', '2018-09-15T12:00:00', 9, 'S', 'El trabajo colaborativo con mis colegas permitió planificar unidades en conjunto y compartir instrumentos de evaluación, con efectos visibles en la participación de mis estudiantes.');

-- Teacher A's answers in period 16 (evaluation 1) that the report compares, and A's progress row
-- with the flags the PD_ACT_ESTADO_AVANCE_T2/_T3/_T5 procedures give for them

INSERT INTO PD_T2 (ID_EVALUACION, ES_DOCENTE, FECHA_CREACION, FECHA_ACTUALIZACION, ID_USR_ACTUALIZACION, T2_TIPO_EVALUACION, T2_ANALISIS_RESULT, T2_DESAF_ESTRATEG) VALUES (1, 1, '2026-04-20T12:00:00', '2026-04-20T12:00:00', 1, '', 'Los resultados muestran que la mayoría de los estudiantes logró identificar las variables del experimento, pero un grupo tuvo dificultades para interpretar los gráficos con los datos obtenidos.', 'El principal desafío es reforzar la lectura de gráficos; para ello usaré guías breves de práctica y trabajo en parejas al inicio de cada clase.');
INSERT INTO PD_T3 (ID_EVALUACION, ES_DOCENTE, FECHA_CREACION, FECHA_ACTUALIZACION, ID_USR_ACTUALIZACION, T3_CARACT_ALUMNOS, T3_CONTEX_ERROR, T3_DESCRIP_ERROR, T3_RETRO_ERROR) VALUES (1, 1, '2026-04-20T12:00:00', '2026-04-20T12:00:00', 1, 'El curso tiene 32 estudiantes con intereses diversos; varios trabajan durante el día, por lo que valoran las actividades concretas y aplicadas a su vida cotidiana.', 'El error apareció durante una actividad de laboratorio sobre mezclas y soluciones.', 'Varios estudiantes confundieron una mezcla homogénea con una sustancia pura porque no distinguían sus componentes a simple vista.', 'Pedí a los estudiantes separar los componentes por evaporación y comparar lo observado con su predicción inicial, lo que les permitió corregir la idea.');
INSERT INTO PD_T5 (ID_EVALUACION, ES_DOCENTE, FECHA_CREACION, FECHA_ACTUALIZACION, ID_USR_ACTUALIZACION, T5_OPCION_M3, T5_TC_BALANCE) VALUES (1, 1, '2026-04-20T12:00:00', '2026-04-20T12:00:00', 1, 'S', 'El trabajo colaborativo con mis colegas permitió planificar unidades en conjunto y compartir instrumentos de evaluación, con efectos visibles en la participación de los estudiantes.');
INSERT INTO PD_ESTADO_AVANCE (ID_EVALUACION, ID_ESTADO_INFORME_AE, ID_ESTADO_INFORME_PF, ID_ESTADO_INFORME_COPIA, CODIGO_CIERRE, FECHA_ACTUALIZACION, T2_TIPO_EVAL, T2_ANALISIS_RESULT, T2_DESAF_ESTRATEG, T3_CARACT_ALUMNOS, T3_CONTEX_ERROR, T3_DESCRIP_ERROR, T3_RETRO_ERROR, T5_OPCION_M3, T5_TC_BALANCE) VALUES (1, 1, 1, 1, '', '2026-04-20T12:00:00', '', 1, 1, 1, 1, 1, 1, 1, 1);

-- Detections: 2018 T2 and T5, 2017 T3, 2016 T2 reach 80%; the rows below 80% do not show

INSERT INTO BO_DETECCION (RUT_DOCENTE1, RUT_DOCENTE2, PERIODO2, TAREA, NOMBRE_TAREA, PORCENTAJE) VALUES (12345678, 13131313, 2018, 1, 'T2_ANALISIS_RESULT', 0.9200);
INSERT INTO BO_DETECCION (RUT_DOCENTE1, RUT_DOCENTE2, PERIODO2, TAREA, NOMBRE_TAREA, PORCENTAJE) VALUES (12345678, 13131313, 2018, 2, 'T2_DESAF_ESTRATEG', 0.8500);
INSERT INTO BO_DETECCION (RUT_DOCENTE1, RUT_DOCENTE2, PERIODO2, TAREA, NOMBRE_TAREA, PORCENTAJE) VALUES (12345678, 13131313, 2018, 6, 'T5_TC_BALANCE', 0.9000);
INSERT INTO BO_DETECCION (RUT_DOCENTE1, RUT_DOCENTE2, PERIODO2, TAREA, NOMBRE_TAREA, PORCENTAJE) VALUES (12345678, 13131313, 2017, 3, 'T3_CARACT_ALUMNOS', 0.8800);
INSERT INTO BO_DETECCION (RUT_DOCENTE1, RUT_DOCENTE2, PERIODO2, TAREA, NOMBRE_TAREA, PORCENTAJE) VALUES (12345678, 13131313, 2017, 4, 'T3_DESCRIP_ERROR', 0.6000);
INSERT INTO BO_DETECCION (RUT_DOCENTE1, RUT_DOCENTE2, PERIODO2, TAREA, NOMBRE_TAREA, PORCENTAJE) VALUES (12345678, 13131313, 2017, 5, 'T3_RETRO_ERROR', 0.8100);
INSERT INTO BO_DETECCION (RUT_DOCENTE1, RUT_DOCENTE2, PERIODO2, TAREA, NOMBRE_TAREA, PORCENTAJE) VALUES (12345678, 13131313, 2016, 1, 'T2_ANALISIS_RESULT', 0.9500);
INSERT INTO BO_DETECCION (RUT_DOCENTE1, RUT_DOCENTE2, PERIODO2, TAREA, NOMBRE_TAREA, PORCENTAJE) VALUES (12345678, 13131313, 2016, 6, 'T5_TC_BALANCE', 0.5000);
GO

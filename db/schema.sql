-- ControlDeHoras database schema (MariaDB 10.11): every table, column and function the code in src/ uses,
-- plus the lookup rows it relies on. Load into an existing, empty database (the same script serves
-- `intranet` and `Preproduccion`), e.g.  mariadb intranet < db/schema.sql
-- Needs the `murano` schema (stubs/murano.sql) loaded first: the view murano_Proveedores reads it.
--
-- Flags the VB code reads are TINYINT(4), never TINYINT(1): MySqlConnector returns TINYINT(1) as Boolean.
-- No foreign keys: the code deletes parents without touching children (e.g. horas_convenio).
-- Rerunnable: CREATE ... IF NOT EXISTS and INSERT IGNORE.

SET NAMES utf8mb4;

-- ---------------------------------------------------------------------------------------------------
-- Companies, offices, centres
-- ---------------------------------------------------------------------------------------------------

CREATE TABLE IF NOT EXISTS empresas (
    id_empresa            INT(11)      NOT NULL AUTO_INCREMENT,
    empresa               VARCHAR(100) NOT NULL,
    cod_empresa           VARCHAR(10)  NULL DEFAULT NULL,
    id_empresa_padre      INT(11)      NULL DEFAULT NULL,
    id_delegacion_central INT(11)      NULL DEFAULT NULL,
    cod_empresa_murano    VARCHAR(10)  NULL DEFAULT NULL,
    is_internal           TINYINT(4)   NOT NULL DEFAULT 0,
    PRIMARY KEY (id_empresa)
) ENGINE=InnoDB DEFAULT CHARSET=utf8mb4 COLLATE=utf8mb4_general_ci;

CREATE TABLE IF NOT EXISTS delegaciones (
    id_delegacion              INT(11)      NOT NULL AUTO_INCREMENT,
    delegacion                 VARCHAR(100) NOT NULL,
    id_empresa                 INT(11)      NOT NULL,
    is_permitido_crear_asuntos TINYINT(4)   NOT NULL DEFAULT 0,
    PRIMARY KEY (id_delegacion)
) ENGINE=InnoDB DEFAULT CHARSET=utf8mb4 COLLATE=utf8mb4_general_ci;

CREATE TABLE IF NOT EXISTS centros_trabajo (
    id_centro_trabajo    INT(11)      NOT NULL AUTO_INCREMENT,
    centro_trabajo       VARCHAR(150) NOT NULL,
    cod_ct_asesoria      VARCHAR(20)  NULL DEFAULT NULL,
    cod_empresa          VARCHAR(10)  NULL DEFAULT NULL,
    id_delegacion        INT(11)      NULL DEFAULT NULL,
    dividir_horas_extras TINYINT(4)   NOT NULL DEFAULT 0,
    permitir_todas_horas TINYINT(4)   NOT NULL DEFAULT 0,
    PRIMARY KEY (id_centro_trabajo)
) ENGINE=InnoDB DEFAULT CHARSET=utf8mb4 COLLATE=utf8mb4_general_ci;

CREATE TABLE IF NOT EXISTS cuentas_cotizacion (
    id_cuenta_cotizacion INT(11)      NOT NULL AUTO_INCREMENT,
    cuenta_cotizacion    VARCHAR(100) NOT NULL,
    id_empresa           INT(11)      NULL DEFAULT NULL,
    id_delegacion        INT(11)      NULL DEFAULT NULL,
    tipo_cc              VARCHAR(10)  NULL DEFAULT NULL,   -- 'ETT' for temp agencies
    PRIMARY KEY (id_cuenta_cotizacion)
) ENGINE=InnoDB DEFAULT CHARSET=utf8mb4 COLLATE=utf8mb4_general_ci;

CREATE TABLE IF NOT EXISTS centros_cotizacion (
    id_centro_cotizacion   INT(11)      NOT NULL AUTO_INCREMENT,
    centro_cotizacion      VARCHAR(150) NOT NULL,
    cod_empresa            VARCHAR(10)  NULL DEFAULT NULL,
    id_cuenta_cotizacion   INT(11)      NULL DEFAULT NULL,
    murano_CodigoEmpresa   INT(11)      NULL DEFAULT NULL,
    murano_CodigoProveedor VARCHAR(15)  NULL DEFAULT NULL,
    PRIMARY KEY (id_centro_cotizacion)
) ENGINE=InnoDB DEFAULT CHARSET=utf8mb4 COLLATE=utf8mb4_general_ci;

CREATE TABLE IF NOT EXISTS centros_negocio (
    siglas_centro_negocio VARCHAR(10) NOT NULL,
    PRIMARY KEY (siglas_centro_negocio)
) ENGINE=InnoDB DEFAULT CHARSET=utf8mb4 COLLATE=utf8mb4_general_ci;

CREATE TABLE IF NOT EXISTS divisiones (
    id_division  INT(11)      NOT NULL AUTO_INCREMENT,
    division     VARCHAR(100) NOT NULL,
    cod_division VARCHAR(10)  NOT NULL,
    PRIMARY KEY (id_division)
) ENGINE=InnoDB DEFAULT CHARSET=utf8mb4 COLLATE=utf8mb4_general_ci;

CREATE TABLE IF NOT EXISTS actividades (
    id_actividad  INT(11)     NOT NULL AUTO_INCREMENT,
    cod_actividad VARCHAR(20) NOT NULL,
    PRIMARY KEY (id_actividad)
) ENGINE=InnoDB DEFAULT CHARSET=utf8mb4 COLLATE=utf8mb4_general_ci;

-- ---------------------------------------------------------------------------------------------------
-- Employees, phone lines, permissions
-- ---------------------------------------------------------------------------------------------------

CREATE TABLE IF NOT EXISTS empleados (
    cod_empleado       INT(11)      NOT NULL,            -- assigned outside this app
    cod_RRHH           VARCHAR(20)  NULL DEFAULT NULL,
    nombre             VARCHAR(100) NOT NULL,
    apellidos          VARCHAR(150) NOT NULL,
    nombre_completo    VARCHAR(255) NULL DEFAULT NULL,   -- plain column read by the code (e.g. 'DEMO, USUARIO')
    email              VARCHAR(150) NULL DEFAULT NULL,   -- login lookup (autenticarLDAP.vb)
    id_email           INT(11)      NULL DEFAULT NULL,   -- -> emails_zimbra
    is_activo_doraemon TINYINT(4)   NULL DEFAULT 0,      -- login needs 1
    PRIMARY KEY (cod_empleado),
    KEY idx_empleados_email (email)
) ENGINE=InnoDB DEFAULT CHARSET=utf8mb4 COLLATE=utf8mb4_general_ci;

CREATE TABLE IF NOT EXISTS emails_zimbra (
    id_email INT(11)      NOT NULL AUTO_INCREMENT,
    email    VARCHAR(150) NOT NULL,
    PRIMARY KEY (id_email)
) ENGINE=InnoDB DEFAULT CHARSET=utf8mb4 COLLATE=utf8mb4_general_ci;

CREATE TABLE IF NOT EXISTS lineas_telefonicas (
    id_linea  INT(11)     NOT NULL AUTO_INCREMENT,
    num_corto VARCHAR(10) NULL DEFAULT NULL,
    num_largo VARCHAR(20) NULL DEFAULT NULL,
    PRIMARY KEY (id_linea)
) ENGINE=InnoDB DEFAULT CHARSET=utf8mb4 COLLATE=utf8mb4_general_ci;

CREATE TABLE IF NOT EXISTS historico_lineas_empleados (
    id          INT(11) NOT NULL AUTO_INCREMENT,
    id_empleado INT(11) NOT NULL,
    id_linea    INT(11) NOT NULL,
    f_fin       DATE    NULL DEFAULT NULL,
    PRIMARY KEY (id)
) ENGINE=InnoDB DEFAULT CHARSET=utf8mb4 COLLATE=utf8mb4_general_ci;

CREATE TABLE IF NOT EXISTS relacion_empleado_delegacion (
    cod_empleado  INT(11) NOT NULL,
    id_delegacion INT(11) NOT NULL,
    PRIMARY KEY (cod_empleado, id_delegacion)
) ENGINE=InnoDB DEFAULT CHARSET=utf8mb4 COLLATE=utf8mb4_general_ci;

CREATE TABLE IF NOT EXISTS empleados_empresas_picajes (
    id                INT(11)    NOT NULL AUTO_INCREMENT,
    id_empleado       INT(11)    NOT NULL,
    id_empresa        INT(11)    NOT NULL,
    is_predeterminada TINYINT(4) NOT NULL DEFAULT 0,
    PRIMARY KEY (id)
) ENGINE=InnoDB DEFAULT CHARSET=utf8mb4 COLLATE=utf8mb4_general_ci;

CREATE TABLE IF NOT EXISTS permissions (
    id        INT(11)      NOT NULL AUTO_INCREMENT,
    slug      VARCHAR(100) NOT NULL,
    id_modulo INT(11)      NOT NULL,                      -- 10 = this app
    PRIMARY KEY (id)
) ENGINE=InnoDB DEFAULT CHARSET=utf8mb4 COLLATE=utf8mb4_general_ci;

CREATE TABLE IF NOT EXISTS permission_user (
    permission_id INT(11) NOT NULL,
    user_id       INT(11) NOT NULL,                       -- empleados.cod_empleado
    PRIMARY KEY (permission_id, user_id)
) ENGINE=InnoDB DEFAULT CHARSET=utf8mb4 COLLATE=utf8mb4_general_ci;

CREATE TABLE IF NOT EXISTS role_user (
    role_id INT(11) NOT NULL,
    user_id INT(11) NOT NULL,
    PRIMARY KEY (role_id, user_id)
) ENGINE=InnoDB DEFAULT CHARSET=utf8mb4 COLLATE=utf8mb4_general_ci;

CREATE TABLE IF NOT EXISTS permission_role (
    permission_id INT(11) NOT NULL,
    role_id       INT(11) NOT NULL,
    PRIMARY KEY (permission_id, role_id)
) ENGINE=InnoDB DEFAULT CHARSET=utf8mb4 COLLATE=utf8mb4_general_ci;

-- ---------------------------------------------------------------------------------------------------
-- Contracts
-- ---------------------------------------------------------------------------------------------------

CREATE TABLE IF NOT EXISTS contratos (
    cod_contrato  VARCHAR(10)  NOT NULL,
    tipo_contrato VARCHAR(150) NULL DEFAULT NULL,
    duracion      VARCHAR(150) NULL DEFAULT NULL,
    jornada       VARCHAR(150) NULL DEFAULT NULL,
    nc_xlsx       VARCHAR(255) NULL DEFAULT NULL,
    PRIMARY KEY (cod_contrato)
) ENGINE=InnoDB DEFAULT CHARSET=utf8mb4 COLLATE=utf8mb4_general_ci;

CREATE TABLE IF NOT EXISTS tipos_retribucion (
    id_tipo_retribucion INT(11)     NOT NULL AUTO_INCREMENT,
    cod_retribucion     VARCHAR(10) NOT NULL,
    PRIMARY KEY (id_tipo_retribucion)
) ENGINE=InnoDB DEFAULT CHARSET=utf8mb4 COLLATE=utf8mb4_general_ci;

CREATE TABLE IF NOT EXISTS historico_contratos (
    id_historico_contrato INT(11)      NOT NULL AUTO_INCREMENT,
    cod_empleado          INT(11)      NOT NULL,
    id_centro_cotizacion  INT(11)      NULL DEFAULT NULL,
    id_contrato           VARCHAR(10)  NULL DEFAULT NULL,  -- -> contratos.cod_contrato
    f_alta                DATE         NOT NULL,
    f_baja                DATE         NULL DEFAULT NULL,  -- NULL = open
    f_antiguedad          DATE         NULL DEFAULT NULL,
    f_alta_contrato       DATE         NULL DEFAULT NULL,
    porcentaje_jornada    DECIMAL(5,2) NOT NULL DEFAULT 100.00,
    d_i                   CHAR(1)      NULL DEFAULT NULL,  -- 'D' / 'I'
    h                     CHAR(1)      NULL DEFAULT NULL,  -- 'H'
    categoria_gestoria    VARCHAR(150) NULL DEFAULT NULL,
    oficio_gestoria       VARCHAR(150) NULL DEFAULT NULL,
    objeto_contrato       VARCHAR(255) NULL DEFAULT NULL,
    id_subcontrato        INT(11)      NULL DEFAULT NULL,
    id_gestoria           VARCHAR(50)  NULL DEFAULT NULL,
    PRIMARY KEY (id_historico_contrato),
    KEY idx_hc_empleado (cod_empleado)
) ENGINE=InnoDB DEFAULT CHARSET=utf8mb4 COLLATE=utf8mb4_general_ci;

CREATE TABLE IF NOT EXISTS contratos_centros_trabajo (
    id_contrato_centro_trabajo INT(11)     NOT NULL AUTO_INCREMENT,
    id_historico_contrato      INT(11)     NOT NULL,
    id_centro_trabajo          INT(11)     NOT NULL,
    incremental_centro         INT(11)     NULL DEFAULT NULL,
    f_inicio                   DATE        NOT NULL,
    f_fin                      DATE        NULL DEFAULT NULL,
    id_gestoria                VARCHAR(50) NULL DEFAULT NULL,
    fh_insert                  DATETIME    NULL DEFAULT NULL,
    PRIMARY KEY (id_contrato_centro_trabajo),
    KEY idx_cct_contrato (id_historico_contrato)
) ENGINE=InnoDB DEFAULT CHARSET=utf8mb4 COLLATE=utf8mb4_general_ci;

-- must not get columns cod_empleado or f_picaje (GenerarInforme.9.vb selects hccu.* next to them)
CREATE TABLE IF NOT EXISTS historico_contratos_condiciones (
    id_condicion          INT(11)       NOT NULL AUTO_INCREMENT,
    id_historico_contrato INT(11)       NOT NULL,
    num_condicion         INT(11)       NOT NULL,
    f_ini_condicion       DATE          NOT NULL,
    f_fin_condicion       DATE          NULL DEFAULT NULL,
    d_i                   CHAR(1)       NULL DEFAULT NULL,
    coste_hn              DECIMAL(10,2) NULL DEFAULT NULL,
    coste_hen             DECIMAL(10,2) NULL DEFAULT NULL,
    coste_hef             DECIMAL(10,2) NULL DEFAULT NULL,
    PRIMARY KEY (id_condicion)
) ENGINE=InnoDB DEFAULT CHARSET=utf8mb4 COLLATE=utf8mb4_general_ci;

CREATE TABLE IF NOT EXISTS historico_condicionesPeriodos_defecto (
    id        INT(11)       NOT NULL AUTO_INCREMENT,
    f_inicio  DATE          NOT NULL,
    f_fin     DATE          NULL DEFAULT NULL,
    G_R       CHAR(1)       NOT NULL,                    -- 'R'
    d_i       CHAR(1)       NOT NULL,                    -- 'D' / 'I'
    coste_hn  DECIMAL(10,2) NULL DEFAULT NULL,
    coste_hen DECIMAL(10,2) NULL DEFAULT NULL,
    coste_hef DECIMAL(10,2) NULL DEFAULT NULL,
    PRIMARY KEY (id)
) ENGINE=InnoDB DEFAULT CHARSET=utf8mb4 COLLATE=utf8mb4_general_ci;

CREATE TABLE IF NOT EXISTS fr_puestos (
    id_puesto INT(11)      NOT NULL AUTO_INCREMENT,
    puesto    VARCHAR(150) NULL DEFAULT NULL,
    puesto_pt VARCHAR(150) NULL DEFAULT NULL,
    PRIMARY KEY (id_puesto)
) ENGINE=InnoDB DEFAULT CHARSET=utf8mb4 COLLATE=utf8mb4_general_ci;

CREATE TABLE IF NOT EXISTS fr_hist_puestos_empleado (
    id          INT(11) NOT NULL AUTO_INCREMENT,
    id_empleado INT(11) NOT NULL,
    id_puesto   INT(11) NOT NULL,
    f_inicio    DATE    NOT NULL,
    f_fin       DATE    NULL DEFAULT NULL,
    PRIMARY KEY (id)
) ENGINE=InnoDB DEFAULT CHARSET=utf8mb4 COLLATE=utf8mb4_general_ci;

-- ---------------------------------------------------------------------------------------------------
-- Temp agencies (ETT) and the ERP view
-- ---------------------------------------------------------------------------------------------------

CREATE TABLE IF NOT EXISTS etts_contrato_pedido (
    id_contrato_ett             INT(11)       NOT NULL AUTO_INCREMENT,
    id_centro_cotizacion        INT(11)       NOT NULL,
    id_codigoPedidoMurano       VARCHAR(50)   NULL DEFAULT NULL,  -- murano_CabeceraPedidoProveedor.IdPedidoPro
    id_empresaMatriz            INT(11)       NULL DEFAULT NULL,
    fecha_contrato              DATE          NULL DEFAULT NULL,
    fecha_fin_contrato_prevista DATE          NULL DEFAULT NULL,
    horas_previstas             DECIMAL(10,2) NULL DEFAULT NULL,
    id_usuario_creacion         INT(11)       NULL DEFAULT NULL,
    fecha_creacion              DATETIME      NULL DEFAULT NULL,
    PRIMARY KEY (id_contrato_ett)
) ENGINE=InnoDB DEFAULT CHARSET=utf8mb4 COLLATE=utf8mb4_general_ci;

CREATE TABLE IF NOT EXISTS etts_historico_condiciones_ett (
    id                         INT(11)       NOT NULL AUTO_INCREMENT,
    id_contrato_ett            INT(11)       NOT NULL,
    F_fin                      DATETIME      NULL DEFAULT NULL,
    Incr_H_Nocturna_Empl       DECIMAL(10,2) NULL DEFAULT NULL,
    Incr_H_Festiva_Empl        DECIMAL(10,2) NULL DEFAULT NULL,
    Precio_Empl_Desplazamiento DECIMAL(10,2) NULL DEFAULT NULL,
    Precio_Empl_Dieta          DECIMAL(10,2) NULL DEFAULT NULL,
    Precio_Empl_Incidencia     DECIMAL(10,2) NULL DEFAULT NULL,
    Precio_Ett_H_Normal        DECIMAL(10,2) NULL DEFAULT NULL,
    Precio_Ett_H_Nocturna      DECIMAL(10,2) NULL DEFAULT NULL,
    Precio_Ett_H_Festiva       DECIMAL(10,2) NULL DEFAULT NULL,
    Porc_Ett_Desplazamiento    DECIMAL(10,2) NULL DEFAULT NULL,
    Porc_Ett_Dieta             DECIMAL(10,2) NULL DEFAULT NULL,
    Porc_Ett_Incidencia        DECIMAL(10,2) NULL DEFAULT NULL,
    PRIMARY KEY (id)
) ENGINE=InnoDB DEFAULT CHARSET=utf8mb4 COLLATE=utf8mb4_general_ci;

-- The INSERT writes F_incio (sic) and the SELECT reads F_inicio: both columns exist on purpose.
CREATE TABLE IF NOT EXISTS etts_historico_condiciones_ett_comision_ett (
    id_Condiciones_Etts          INT(11)       NOT NULL AUTO_INCREMENT,
    id_centro_cotizacion         INT(11)       NOT NULL,
    Coste_Hora_Facturada_hasta14 DECIMAL(10,2) NULL DEFAULT NULL,
    Coste_Hora_Facturada_mas14   DECIMAL(10,2) NULL DEFAULT NULL,
    Porc_Ett_Desplazamiento      DECIMAL(10,2) NULL DEFAULT NULL,
    Porc_Ett_Dieta               DECIMAL(10,2) NULL DEFAULT NULL,
    Porc_Ett_Incidencia          DECIMAL(10,2) NULL DEFAULT NULL,
    F_incio                      DATE          NULL DEFAULT NULL,
    F_inicio                     DATE          NULL DEFAULT NULL,
    F_fin                        DATETIME      NULL DEFAULT NULL,  -- NULL = current
    cod_empl_creacion            INT(11)       NULL DEFAULT NULL,
    Fh_creacion                  DATETIME      NULL DEFAULT NULL,
    PRIMARY KEY (id_Condiciones_Etts)
) ENGINE=InnoDB DEFAULT CHARSET=utf8mb4 COLLATE=utf8mb4_general_ci;

CREATE TABLE IF NOT EXISTS etts_historico_condiciones_ett_por_categoria (
    id_Condiciones_Etts  INT(11)       NOT NULL AUTO_INCREMENT,
    id_centro_cotizacion INT(11)       NOT NULL,
    id_puesto            INT(11)       NOT NULL,
    Precio_H_Normal      DECIMAL(10,2) NULL DEFAULT NULL,
    Porc_H_Nocturna      DECIMAL(10,2) NULL DEFAULT NULL,
    Porc_H_Festiva       DECIMAL(10,2) NULL DEFAULT NULL,
    F_incio              DATE          NULL DEFAULT NULL,
    F_inicio             DATE          NULL DEFAULT NULL,
    F_fin                DATETIME      NULL DEFAULT NULL,
    cod_empl_creacion    INT(11)       NULL DEFAULT NULL,
    Fh_creacion          DATETIME      NULL DEFAULT NULL,
    PRIMARY KEY (id_Condiciones_Etts)
) ENGINE=InnoDB DEFAULT CHARSET=utf8mb4 COLLATE=utf8mb4_general_ci;

CREATE TABLE IF NOT EXISTS tipos_ficheros (
    id_tipo_fichero INT(11)      NOT NULL AUTO_INCREMENT,
    tipo_fichero    VARCHAR(100) NOT NULL,
    id_submodulo    INT(11)      NOT NULL,               -- 32 = ETT documents
    PRIMARY KEY (id_tipo_fichero)
) ENGINE=InnoDB DEFAULT CHARSET=utf8mb4 COLLATE=utf8mb4_general_ci;

CREATE TABLE IF NOT EXISTS historico_documentacion_etts (
    id               INT(11)     NOT NULL AUTO_INCREMENT,
    CodigoProveedor  VARCHAR(36) NOT NULL,
    tipo_fichero     INT(11)     NOT NULL,               -- -> tipos_ficheros.id_tipo_fichero
    numero_documento VARCHAR(50) NULL DEFAULT NULL,
    fecha_inicio     DATE        NULL DEFAULT NULL,
    fecha_fin        DATE        NULL DEFAULT NULL,
    PRIMARY KEY (id)
) ENGINE=InnoDB DEFAULT CHARSET=utf8mb4 COLLATE=utf8mb4_general_ci;

-- Subcontratas.vb:458 reads murano_Proveedores without the schema prefix.
CREATE OR REPLACE SQL SECURITY INVOKER VIEW murano_Proveedores AS
    SELECT CodigoEmpresa, CodigoProveedor, IdProveedor, RazonSocial FROM murano.murano_Proveedores;

-- ---------------------------------------------------------------------------------------------------
-- Asuntos (matters) and hour types
-- ---------------------------------------------------------------------------------------------------

CREATE TABLE IF NOT EXISTS estados_asuntos (
    estado_asunto_libro      VARCHAR(50) NOT NULL,
    is_permitido_picar_horas TINYINT(4)  NOT NULL DEFAULT 0,
    PRIMARY KEY (estado_asunto_libro)
) ENGINE=InnoDB DEFAULT CHARSET=utf8mb4 COLLATE=utf8mb4_general_ci;

-- must not get columns id_subasunto or id_tipo_hora (unqualified in joins with subasuntos / tipos_horas)
CREATE TABLE IF NOT EXISTS asuntos (
    id_asunto                        INT(11)      NOT NULL AUTO_INCREMENT,
    asunto                           VARCHAR(20)  NOT NULL,
    estado_asunto_libro              VARCHAR(50)  NULL DEFAULT NULL,
    id_division                      INT(11)      NULL DEFAULT NULL,
    id_actividad                     INT(11)      NULL DEFAULT NULL,
    cod_cn                           VARCHAR(10)  NULL DEFAULT NULL,
    mtto_nobita                      TINYINT(4)   NOT NULL DEFAULT 0,  -- maintenance flag (spelling 1)
    mtto_cybenor                     TINYINT(4)   NOT NULL DEFAULT 0,  -- same flag (spelling 2), both used
    is_permitido_picar_horas         TINYINT(4)   NOT NULL DEFAULT 1,
    id_asunto_equiv_borrar_sustituir INT(11)      NULL DEFAULT NULL,
    id_delegacion_libro_asuntos      INT(11)      NULL DEFAULT NULL,
    id_delegacion_proxima            INT(11)      NULL DEFAULT NULL,
    id_delegacion_almacen            INT(11)      NULL DEFAULT NULL,
    f_notificacion                   DATETIME     NULL DEFAULT NULL,
    f_cierre                         DATE         NULL DEFAULT NULL,
    responsable_solvirel             VARCHAR(150) NULL DEFAULT NULL,
    cod_responsable_solvirel         INT(11)      NULL DEFAULT NULL,
    cliente                          VARCHAR(255) NULL DEFAULT NULL,
    cod_oferta                       VARCHAR(50)  NULL DEFAULT NULL,
    num_pedido_contrato              VARCHAR(50)  NULL DEFAULT NULL,
    observaciones                    TEXT         NULL DEFAULT NULL,
    PRIMARY KEY (id_asunto),
    KEY idx_asuntos_asunto (asunto)
) ENGINE=InnoDB DEFAULT CHARSET=utf8mb4 COLLATE=utf8mb4_general_ci;

CREATE TABLE IF NOT EXISTS subasuntos (
    id_subasunto     INT(11)      NOT NULL AUTO_INCREMENT,
    id_asunto        INT(11)      NOT NULL,
    subasunto        INT(11)      NOT NULL DEFAULT 0,     -- 0 = base sub-matter
    siglas_prev      VARCHAR(5)   NOT NULL DEFAULT '',
    siglas_post      VARCHAR(10)  NOT NULL DEFAULT '',
    nombre_subasunto VARCHAR(255) NULL DEFAULT NULL,
    descripcion      TEXT         NULL DEFAULT NULL,
    id_delegacion    INT(11)      NULL DEFAULT NULL,
    PRIMARY KEY (id_subasunto),
    KEY idx_subasuntos_asunto (id_asunto)
) ENGINE=InnoDB DEFAULT CHARSET=utf8mb4 COLLATE=utf8mb4_general_ci;

CREATE TABLE IF NOT EXISTS historico_tareas (
    id_historico_tarea INT(11) NOT NULL AUTO_INCREMENT,
    id_subasunto       INT(11) NULL DEFAULT NULL,
    PRIMARY KEY (id_historico_tarea)
) ENGINE=InnoDB DEFAULT CHARSET=utf8mb4 COLLATE=utf8mb4_general_ci;

CREATE TABLE IF NOT EXISTS agrupacion_tipos_horas (
    id_agrupacion_horas INT(11)     NOT NULL AUTO_INCREMENT,
    agrupacion          VARCHAR(50) NOT NULL,
    tipo_agrupacion     VARCHAR(20) NOT NULL,            -- 'Convencionales' / 'Extras'
    agrupacion_precio   VARCHAR(20) NOT NULL,            -- 'Convencionales' / 'Extras' / 'Festivas'
    PRIMARY KEY (id_agrupacion_horas)
) ENGINE=InnoDB DEFAULT CHARSET=utf8mb4 COLLATE=utf8mb4_general_ci;

CREATE TABLE IF NOT EXISTS tipos_horas (
    id_tipo_hora            INT(11)      NOT NULL,
    descripcion             VARCHAR(100) NOT NULL,
    orden                   INT(11)      NOT NULL,
    campo_vista             VARCHAR(50)  NOT NULL,       -- name of the NumericUpDown on NuevoParte_form
    id_agrupacion_tipo_hora INT(11)      NOT NULL,
    is_permitida_mtto       TINYINT(4)   NOT NULL DEFAULT 0,
    is_permitida_generica   TINYINT(4)   NOT NULL DEFAULT 0,
    PRIMARY KEY (id_tipo_hora)
) ENGINE=InnoDB DEFAULT CHARSET=utf8mb4 COLLATE=utf8mb4_general_ci;

-- one of the two ids is NULL per row; no column may be named id_tipo_hora
CREATE TABLE IF NOT EXISTS asuntos_tipos_horas_permitidas (
    id                     INT(11) NOT NULL AUTO_INCREMENT,
    id_asunto              INT(11) NOT NULL,
    id_tipo_hora_permitida INT(11) NULL DEFAULT NULL,
    id_agrupacion_hora     INT(11) NULL DEFAULT NULL,
    PRIMARY KEY (id)
) ENGINE=InnoDB DEFAULT CHARSET=utf8mb4 COLLATE=utf8mb4_general_ci;

-- ---------------------------------------------------------------------------------------------------
-- Time entries (picajes)
-- ---------------------------------------------------------------------------------------------------

CREATE TABLE IF NOT EXISTS partes_horas (
    id_parte_hora     INT(11) NOT NULL AUTO_INCREMENT,
    fh_parte_hora     DATE    NOT NULL,
    id_empleado_parte INT(11) NOT NULL,
    PRIMARY KEY (id_parte_hora)
) ENGINE=InnoDB DEFAULT CHARSET=utf8mb4 COLLATE=utf8mb4_general_ci;

-- children reference id_hist_picaje as id_historico_picaje
CREATE TABLE IF NOT EXISTS historico_picajes (
    id_hist_picaje        INT(11)     NOT NULL AUTO_INCREMENT,
    id_historico_contrato INT(11)     NULL DEFAULT NULL,   -- set when the employee had a contract...
    id_empleado           INT(11)     NULL DEFAULT NULL,   -- ...otherwise this
    revision              INT(11)     NOT NULL DEFAULT 1,
    id_subasunto          INT(11)     NULL DEFAULT NULL,
    f_picaje              DATE        NOT NULL,
    observaciones         TEXT        NULL DEFAULT NULL,
    id_empleado_creacion  INT(11)     NOT NULL,
    fh_creacion_picaje    DATETIME    NOT NULL,
    id_empleado_mod       INT(11)     NULL DEFAULT NULL,
    fh_mod                DATETIME    NULL DEFAULT NULL,
    is_pdte_revisar       TINYINT(4)  NOT NULL DEFAULT 0,
    origen_picaje         VARCHAR(20) NULL DEFAULT NULL,   -- 'Nobita'
    id_parte_hora         INT(11)     NULL DEFAULT NULL,
    PRIMARY KEY (id_hist_picaje),
    KEY idx_hp_fecha (f_picaje),
    KEY idx_hp_contrato (id_historico_contrato),
    KEY idx_hp_empleado (id_empleado)
) ENGINE=InnoDB DEFAULT CHARSET=utf8mb4 COLLATE=utf8mb4_general_ci;

CREATE TABLE IF NOT EXISTS desglose_picaje (
    id_desglose_picaje  INT(11)      NOT NULL AUTO_INCREMENT,
    id_historico_picaje INT(11)      NOT NULL,
    id_tipo_hora        INT(11)      NOT NULL,
    horas               DECIMAL(6,2) NOT NULL DEFAULT 0.00,
    PRIMARY KEY (id_desglose_picaje),
    UNIQUE KEY uq_desglose (id_historico_picaje, id_tipo_hora)
) ENGINE=InnoDB DEFAULT CHARSET=utf8mb4 COLLATE=utf8mb4_general_ci;

CREATE TABLE IF NOT EXISTS historico_picajes_versiones_old (
    id_hist_picaje_versiones_old INT(11)     NOT NULL AUTO_INCREMENT,
    id_hist_picaje               INT(11)     NOT NULL,
    revision                     INT(11)     NOT NULL,
    id_historico_contrato        INT(11)     NULL DEFAULT NULL,
    id_empleado                  INT(11)     NULL DEFAULT NULL,
    id_subasunto                 INT(11)     NULL DEFAULT NULL,
    f_picaje                     DATE        NOT NULL,
    observaciones                TEXT        NULL DEFAULT NULL,
    is_pdte_revisar              TINYINT(4)  NOT NULL DEFAULT 0,
    id_empleado_creacion         INT(11)     NULL DEFAULT NULL,
    fh_creacion_picaje           DATETIME    NULL DEFAULT NULL,
    id_empleado_mod              INT(11)     NULL DEFAULT NULL,
    fh_mod                       DATETIME    NULL DEFAULT NULL,
    origen_picaje                VARCHAR(20) NULL DEFAULT NULL,
    id_parte_hora                INT(11)     NULL DEFAULT NULL,
    PRIMARY KEY (id_hist_picaje_versiones_old),
    KEY idx_hpvo_picaje (id_hist_picaje)
) ENGINE=InnoDB DEFAULT CHARSET=utf8mb4 COLLATE=utf8mb4_general_ci;

CREATE TABLE IF NOT EXISTS desglose_picaje_versiones_old (
    id                                INT(11)      NOT NULL AUTO_INCREMENT,
    id_historico_picaje_versiones_old INT(11)      NOT NULL,
    id_tipo_hora                      INT(11)      NOT NULL,
    horas                             DECIMAL(6,2) NOT NULL,
    PRIMARY KEY (id)
) ENGINE=InnoDB DEFAULT CHARSET=utf8mb4 COLLATE=utf8mb4_general_ci;

-- The four archives below are only read by the code (HistoricoBorrados_form.vb).
CREATE TABLE IF NOT EXISTS historico_picajes_borrados (
    id_hist_picaje        INT(11)     NOT NULL,
    id_historico_contrato INT(11)     NULL DEFAULT NULL,
    id_empleado           INT(11)     NULL DEFAULT NULL,
    revision              INT(11)     NOT NULL,
    id_subasunto          INT(11)     NULL DEFAULT NULL,
    f_picaje              DATE        NOT NULL,
    observaciones         TEXT        NULL DEFAULT NULL,
    id_empleado_creacion  INT(11)     NULL DEFAULT NULL,
    fh_creacion_picaje    DATETIME    NULL DEFAULT NULL,
    id_empleado_mod       INT(11)     NULL DEFAULT NULL,
    fh_mod                DATETIME    NULL DEFAULT NULL,
    is_pdte_revisar       TINYINT(4)  NOT NULL DEFAULT 0,
    origen_picaje         VARCHAR(20) NULL DEFAULT NULL,
    id_parte_hora         INT(11)     NULL DEFAULT NULL,
    id_empleado_borra     INT(11)     NULL DEFAULT NULL,
    fh_borrado            DATETIME    NULL DEFAULT NULL,
    PRIMARY KEY (id_hist_picaje)
) ENGINE=InnoDB DEFAULT CHARSET=utf8mb4 COLLATE=utf8mb4_general_ci;

CREATE TABLE IF NOT EXISTS desglose_picaje_borrado (
    id_desglose_picaje  INT(11)      NOT NULL,
    id_historico_picaje INT(11)      NOT NULL,
    id_tipo_hora        INT(11)      NOT NULL,
    horas               DECIMAL(6,2) NOT NULL,
    PRIMARY KEY (id_desglose_picaje)
) ENGINE=InnoDB DEFAULT CHARSET=utf8mb4 COLLATE=utf8mb4_general_ci;

CREATE TABLE IF NOT EXISTS historico_picajes_versiones_old_borradas (
    id_hist_picaje_versiones_old INT(11)     NOT NULL,
    id_hist_picaje               INT(11)     NOT NULL,
    revision                     INT(11)     NOT NULL,
    id_historico_contrato        INT(11)     NULL DEFAULT NULL,
    id_empleado                  INT(11)     NULL DEFAULT NULL,
    id_subasunto                 INT(11)     NULL DEFAULT NULL,
    f_picaje                     DATE        NOT NULL,
    observaciones                TEXT        NULL DEFAULT NULL,
    is_pdte_revisar              TINYINT(4)  NOT NULL DEFAULT 0,
    id_empleado_creacion         INT(11)     NULL DEFAULT NULL,
    fh_creacion_picaje           DATETIME    NULL DEFAULT NULL,
    id_empleado_mod              INT(11)     NULL DEFAULT NULL,
    fh_mod                       DATETIME    NULL DEFAULT NULL,
    origen_picaje                VARCHAR(20) NULL DEFAULT NULL,
    id_parte_hora                INT(11)     NULL DEFAULT NULL,
    PRIMARY KEY (id_hist_picaje_versiones_old)
) ENGINE=InnoDB DEFAULT CHARSET=utf8mb4 COLLATE=utf8mb4_general_ci;

CREATE TABLE IF NOT EXISTS desglose_picaje_versiones_old_borradas (
    id                                INT(11)      NOT NULL,
    id_historico_picaje_versiones_old INT(11)      NOT NULL,
    id_tipo_hora                      INT(11)      NOT NULL,
    horas                             DECIMAL(6,2) NOT NULL,
    PRIMARY KEY (id)
) ENGINE=InnoDB DEFAULT CHARSET=utf8mb4 COLLATE=utf8mb4_general_ci;

-- application log, written over its own connection (Tools.vb)
CREATE TABLE IF NOT EXISTS log_picajes (
    id_log              INT(11)     NOT NULL AUTO_INCREMENT,
    id_empleado         INT(11)     NULL DEFAULT NULL,
    id_historico_picaje INT(11)     NULL DEFAULT NULL,
    fh_log              DATETIME    NOT NULL,
    tipo_mensaje        VARCHAR(20) NOT NULL,             -- 'Info' / 'Error'
    mensaje             TEXT        NOT NULL,
    motivo              TEXT        NULL DEFAULT NULL,
    PRIMARY KEY (id_log)
) ENGINE=InnoDB DEFAULT CHARSET=utf8mb4 COLLATE=utf8mb4_general_ci;

-- ---------------------------------------------------------------------------------------------------
-- Alerts
-- ---------------------------------------------------------------------------------------------------

CREATE TABLE IF NOT EXISTS estados_picajes (
    id_estado_picaje INT(11)     NOT NULL,
    estado_picaje    VARCHAR(50) NOT NULL,
    PRIMARY KEY (id_estado_picaje)
) ENGINE=InnoDB DEFAULT CHARSET=utf8mb4 COLLATE=utf8mb4_general_ci;

CREATE TABLE IF NOT EXISTS alertas_picajes (
    id_alerta_picaje         INT(11)      NOT NULL AUTO_INCREMENT,
    cod_alerta               CHAR(1)      NOT NULL,
    descripcion              VARCHAR(255) NOT NULL,
    id_estado_alerta_defecto INT(11)      NOT NULL,      -- -> estados_picajes
    PRIMARY KEY (id_alerta_picaje),
    UNIQUE KEY uq_cod_alerta (cod_alerta)
) ENGINE=InnoDB DEFAULT CHARSET=utf8mb4 COLLATE=utf8mb4_general_ci;

CREATE TABLE IF NOT EXISTS empleados_estados_alertas_picajes (
    id               INT(11)  NOT NULL AUTO_INCREMENT,
    id_empleado      INT(11)  NOT NULL,
    id_alerta_picaje INT(11)  NOT NULL,
    id_estado_alerta INT(11)  NOT NULL,                   -- -> estados_picajes (1-4)
    id_empleado_crea INT(11)  NULL DEFAULT NULL,
    fh_creacion      DATETIME NULL DEFAULT NULL,
    id_empleado_mod  INT(11)  NULL DEFAULT NULL,
    fh_mod           DATETIME NULL DEFAULT NULL,
    PRIMARY KEY (id)
) ENGINE=InnoDB DEFAULT CHARSET=utf8mb4 COLLATE=utf8mb4_general_ci;

-- ---------------------------------------------------------------------------------------------------
-- Calendars and agreed hours
-- ---------------------------------------------------------------------------------------------------

CREATE TABLE IF NOT EXISTS tipos_dia (
    id_tipo_dia  INT(11)     NOT NULL,
    descripcion  VARCHAR(50) NOT NULL,
    is_laborable TINYINT(4)  NOT NULL DEFAULT 0,
    PRIMARY KEY (id_tipo_dia)
) ENGINE=InnoDB DEFAULT CHARSET=utf8mb4 COLLATE=utf8mb4_general_ci;

CREATE TABLE IF NOT EXISTS dias_semana (
    id_dia_semana INT(11) NOT NULL,                       -- 1 = Monday ... 7 = Sunday
    nombre_corto  CHAR(1) NOT NULL,
    id_tipo_dia   INT(11) NOT NULL,
    PRIMARY KEY (id_dia_semana)
) ENGINE=InnoDB DEFAULT CHARSET=utf8mb4 COLLATE=utf8mb4_general_ci;

CREATE TABLE IF NOT EXISTS fechas (
    fecha         DATE    NOT NULL,
    id_dia_semana INT(11) NOT NULL,
    PRIMARY KEY (fecha)
) ENGINE=InnoDB DEFAULT CHARSET=utf8mb4 COLLATE=utf8mb4_general_ci;

CREATE TABLE IF NOT EXISTS calendarios_base (
    id_calendario_base INT(11)  NOT NULL AUTO_INCREMENT,
    id_empresa         INT(11)  NOT NULL,
    anyo               INT(11)  NOT NULL,
    cod_empleado_crea  INT(11)  NULL DEFAULT NULL,
    fh_creacion        DATETIME NULL DEFAULT NULL,
    PRIMARY KEY (id_calendario_base),
    UNIQUE KEY uq_calendario_base (id_empresa, anyo)
) ENGINE=InnoDB DEFAULT CHARSET=utf8mb4 COLLATE=utf8mb4_general_ci;

CREATE TABLE IF NOT EXISTS calendarios_validaciones (
    id_calendario_validacion INT(11)  NOT NULL AUTO_INCREMENT,
    id_centro_trabajo        INT(11)  NOT NULL,
    anyo                     INT(11)  NOT NULL,
    cod_empleado_valida      INT(11)  NOT NULL,
    fh_validacion            DATETIME NOT NULL,
    cod_empleado_desvalida   INT(11)  NULL DEFAULT NULL,  -- NULL = still valid
    fh_desvalida             DATETIME NULL DEFAULT NULL,
    PRIMARY KEY (id_calendario_validacion)
) ENGINE=InnoDB DEFAULT CHARSET=utf8mb4 COLLATE=utf8mb4_general_ci;

-- id_tipo_festivo: 1 national (centre NULL), 2 centre, 3 'exceso de jornada'
CREATE TABLE IF NOT EXISTS festivos_convenio (
    id_festivo            INT(11)  NOT NULL AUTO_INCREMENT,
    fecha                 DATE     NOT NULL,
    id_centro_trabajo     INT(11)  NULL DEFAULT NULL,
    id_calendario_base    INT(11)  NULL DEFAULT NULL,
    id_tipo_festivo       INT(11)  NULL DEFAULT NULL,
    cod_empleado_creacion INT(11)  NULL DEFAULT NULL,
    fh_creacion           DATETIME NULL DEFAULT NULL,
    PRIMARY KEY (id_festivo),
    KEY idx_festivos_fecha (fecha)
) ENGINE=InnoDB DEFAULT CHARSET=utf8mb4 COLLATE=utf8mb4_general_ci;

-- id_centro_trabajo NULL = company-wide default rule
CREATE TABLE IF NOT EXISTS horas_convenio (
    id_hora_conv          INT(11)      NOT NULL AUTO_INCREMENT,
    id_centro_trabajo     INT(11)      NULL DEFAULT NULL,
    id_tipo_dia           INT(11)      NOT NULL,          -- 1 weekday, 2 weekend, 3 holiday
    tipo_agrupacion       VARCHAR(20)  NOT NULL,          -- 'Convencionales' / 'Extras'
    hora_min              DECIMAL(5,2) NOT NULL DEFAULT 0.00,
    hora_max              DECIMAL(5,2) NOT NULL DEFAULT 0.00,
    f_ini                 DATE         NULL DEFAULT NULL,
    f_fin                 DATE         NULL DEFAULT NULL, -- NULL = open-ended
    cod_empleado_creacion INT(11)      NULL DEFAULT NULL,
    fh_creacion           DATETIME     NULL DEFAULT NULL,
    cod_empleado_mod      INT(11)      NULL DEFAULT NULL,
    fh_mod                DATETIME     NULL DEFAULT NULL,
    PRIMARY KEY (id_hora_conv)
) ENGINE=InnoDB DEFAULT CHARSET=utf8mb4 COLLATE=utf8mb4_general_ci;

CREATE TABLE IF NOT EXISTS horas_convenio_dias (
    id_hora_convenio_dia INT(11) NOT NULL AUTO_INCREMENT,
    id_hora_conv         INT(11) NOT NULL,
    id_dia_semana        INT(11) NOT NULL,
    PRIMARY KEY (id_hora_convenio_dia),
    KEY idx_hcd_conv (id_hora_conv)
) ENGINE=InnoDB DEFAULT CHARSET=utf8mb4 COLLATE=utf8mb4_general_ci;

-- ---------------------------------------------------------------------------------------------------
-- Reports
-- ---------------------------------------------------------------------------------------------------

-- the first row (id 1) must be 'Nóminas y finiquitos' with permite_opciones = 1
CREATE TABLE IF NOT EXISTS informes_picajes_horas (
    id_tipo_informe           INT(11)      NOT NULL,      -- 1-9 select the generator (Filtros_form.vb)
    nombre                    VARCHAR(100) NOT NULL,
    permite_filtrar_fechas    TINYINT(4)   NOT NULL DEFAULT 0,
    permite_filtrar_centros   TINYINT(4)   NOT NULL DEFAULT 0,
    permite_filtrar_empleados TINYINT(4)   NOT NULL DEFAULT 0,
    permite_filtrar_asuntos   TINYINT(4)   NOT NULL DEFAULT 0,
    permite_opciones          TINYINT(4)   NOT NULL DEFAULT 0,
    PRIMARY KEY (id_tipo_informe),
    UNIQUE KEY uq_informe_nombre (nombre)
) ENGINE=InnoDB DEFAULT CHARSET=utf8mb4 COLLATE=utf8mb4_general_ci;

-- ---------------------------------------------------------------------------------------------------
-- Stored function: "caja alta/baja" = first letter upper case, the rest lower case (NULL stays NULL).
-- Used on contratos.tipo_contrato/duracion/jornada and fr_puestos.puesto (FichaEmpleado_form.vb).
-- ---------------------------------------------------------------------------------------------------

DROP FUNCTION IF EXISTS cajaAltaBaja;
CREATE FUNCTION cajaAltaBaja(texto VARCHAR(255) CHARSET utf8mb4) RETURNS VARCHAR(255) CHARSET utf8mb4
    DETERMINISTIC NO SQL
    RETURN CONCAT(UPPER(LEFT(texto, 1)), LOWER(SUBSTRING(texto, 2)));

-- ===================================================================================================
-- Lookup rows
-- ===================================================================================================

-- Company 1 is assigned to users without a company (Inicio_form.vb) and special-cased in reports.
INSERT IGNORE INTO empresas (id_empresa, empresa, cod_empresa, id_empresa_padre, is_internal)
VALUES (1, 'Solvirel-e', '1', NULL, 1);

INSERT IGNORE INTO estados_asuntos (estado_asunto_libro, is_permitido_picar_horas) VALUES
    ('Abierto', 1),
    ('Cerrado', 1),
    ('Terminado', 1),
    ('Gastos Delegación', 1),
    ('Gastos Generales', 1),
    ('Picaje de Horas', 1);

-- Hour groups: 1 normal (max/min checks), 1/2/4 disabled on holidays, 5/6 enabled only then.
INSERT IGNORE INTO agrupacion_tipos_horas (id_agrupacion_horas, agrupacion, tipo_agrupacion, agrupacion_precio) VALUES
    (1, 'Normales',                 'Convencionales', 'Convencionales'),
    (2, 'Extras',                   'Extras',         'Extras'),
    (3, 'Ausencias y permisos',     'Convencionales', 'Convencionales'),
    (4, 'Extras mantenimiento',     'Extras',         'Extras'),
    (5, 'Festivas',                 'Extras',         'Festivas'),
    (6, 'Festivas mantenimiento',   'Extras',         'Festivas');

-- Hour types 1-19; campo_vista = control names on NuevoParte_form.
-- is_permitida_generica: all but the maintenance types 4, 16, 17; is_permitida_mtto: all.
INSERT IGNORE INTO tipos_horas (id_tipo_hora, descripcion, orden, campo_vista, id_agrupacion_tipo_hora, is_permitida_mtto, is_permitida_generica) VALUES
    ( 1, 'Normales',                  1, 'h_normales',             1, 1, 1),
    ( 2, 'Extras',                    2, 'h_extras',               2, 1, 1),
    ( 3, 'Festivos',                  3, 'h_festivos',             5, 1, 1),
    ( 4, 'Extras Mantenimiento',      4, 'h_extras_mantenimiento', 4, 1, 0),
    ( 5, 'Extras Nocturnas',          5, 'h_extras_nocturnas',     2, 1, 1),
    ( 6, 'Nocturnas',                 6, 'h_noct',                 1, 1, 1),
    ( 7, 'Incapacidad Temporal',      7, 'h_incapac',              3, 1, 1),
    ( 8, 'Vacaciones',                8, 'h_vacaciones',           3, 1, 1),
    ( 9, 'Descanso Compensado',       9, 'h_compensado',           3, 1, 1),
    (10, 'Consulta Médica',          10, 'h_medico',               3, 1, 1),
    (11, 'Alta Previa',              11, 'h_altaPrev',             3, 1, 1),
    (12, 'Falta Injustificada',      12, 'h_faltaInjust',          3, 1, 1),
    (13, 'Sindicales',               13, 'h_sindicales',           3, 1, 1),
    (14, 'Permiso Retribuido',       14, 'h_permRet',              3, 1, 1),
    (15, 'Permiso No Retribuido',    15, 'h_permNoRet',            3, 1, 1),
    (16, 'Extras Festivas Mantenimiento', 16, 'h_extra_fest_mant', 6, 1, 0),
    (17, 'Extras Nocturnas Mantenimiento', 17, 'h_extra_noct_mant', 4, 1, 0),
    (18, 'Huelga',                   18, 'h_huelga',               3, 1, 1),
    (19, 'Sanciones',                19, 'h_sanciones',            3, 1, 1);

-- Alert states, compared literally: 1 off, 2 highlight, 3 ask, 4 block.
INSERT IGNORE INTO estados_picajes (id_estado_picaje, estado_picaje) VALUES
    (1, 'Desactivada'),
    (2, 'Resaltar'),
    (3, 'Avisar'),
    (4, 'Bloquear');

-- Alerts A-J (every user gets one empleados_estados_alertas_picajes row per alert).
INSERT IGNORE INTO alertas_picajes (id_alerta_picaje, cod_alerta, descripcion, id_estado_alerta_defecto) VALUES
    ( 1, 'A', 'Horas normales en día no laborable o festivo',       3),
    ( 2, 'B', 'Asunto cerrado',                                     3),
    ( 3, 'C', 'Horas convencionales por encima del máximo diario',  3),
    ( 4, 'D', 'Horas convencionales por debajo del mínimo diario',  2),
    ( 5, 'E', 'Empleado sin contrato activo',                       3),
    ( 6, 'F', 'Horas festivas ya imputadas ese día en el subasunto', 3),
    ( 7, 'G', 'Día laborable sin horas',                            2),
    ( 8, 'H', 'Horas extra por debajo del mínimo',                  2),
    ( 9, 'I', 'Horas extra por encima del máximo',                  2),
    (10, 'J', 'Centro sin horario de convenio para la fecha',       2);

-- Module-10 permissions. '<alert letter><estado id>' slugs list the states a user may pick per alert;
-- every other slug starts with '_'.
INSERT IGNORE INTO permissions (id, slug, id_modulo) VALUES
    (1, '_acceso_nobita', 10),
    (2, '_gestion_subcontratas', 10),
    (3, '_verCostesHoras', 10),
    (4, '_generar_informe_costes_asuntos', 10),
    (5, '_borrar_subasuntos', 10),
    (6, '_crear_asuntos', 10),
    (7, '_renombrar_subasuntos', 10),
    (8, '_asignar_delegacion', 10),
    (9, '_modificar_estado_alertas', 10);
INSERT IGNORE INTO permissions (id, slug, id_modulo)
    SELECT 100 + a.id_alerta_picaje * 10 + e.id_estado_picaje, CONCAT(LOWER(a.cod_alerta), e.id_estado_picaje), 10
    FROM alertas_picajes AS a CROSS JOIN estados_picajes AS e;

-- Report catalogue (flags: fechas / centros / empleados / asuntos / opciones).
INSERT IGNORE INTO informes_picajes_horas (id_tipo_informe, nombre, permite_filtrar_fechas, permite_filtrar_centros, permite_filtrar_empleados, permite_filtrar_asuntos, permite_opciones) VALUES
    (1, 'Nóminas y finiquitos',             1, 1, 1, 0, 1),
    (2, 'Total horas operarios por centro', 1, 1, 0, 1, 1),
    (3, 'Horas operarios por días',         1, 0, 1, 0, 1),
    (4, 'Resumen de coste por asunto',      1, 1, 0, 1, 1),
    (5, 'Partes con alertas',               1, 1, 1, 0, 0),
    (6, 'Partes pendientes de revisar',     1, 0, 0, 0, 0),
    (7, 'Fichas empleados',                 0, 0, 1, 0, 0),
    (8, 'Controles de horas',               1, 1, 1, 1, 1),
    (9, 'Control horas por asunto',         1, 0, 0, 1, 0);

INSERT IGNORE INTO tipos_dia (id_tipo_dia, descripcion, is_laborable) VALUES
    (1, 'Entre semana', 1),
    (2, 'Fin de semana', 0),
    (3, 'Festivo', 0);

-- nombre_corto L..V are the calendar checkbox texts
INSERT IGNORE INTO dias_semana (id_dia_semana, nombre_corto, id_tipo_dia) VALUES
    (1, 'L', 1), (2, 'M', 1), (3, 'X', 1), (4, 'J', 1), (5, 'V', 1), (6, 'S', 2), (7, 'D', 2);

-- One row per day, 2010-01-01 .. 2035-12-31 (id_dia_semana: Monday = 1).
SET SESSION max_recursive_iterations = 100000;
INSERT IGNORE INTO fechas (fecha, id_dia_semana)
    WITH RECURSIVE d (fecha) AS (
        SELECT DATE '2010-01-01'
        UNION ALL
        SELECT fecha + INTERVAL 1 DAY FROM d WHERE fecha < DATE '2035-12-31'
    )
    SELECT fecha, WEEKDAY(fecha) + 1 FROM d;

-- Company-wide default schedule (id_centro_trabajo NULL): the fallback the code uses for centres
-- without their own rows, and the template it copies to a centre (ReformaCalendarioDetalles.vb).
INSERT IGNORE INTO horas_convenio (id_hora_conv, id_centro_trabajo, id_tipo_dia, tipo_agrupacion, hora_min, hora_max, f_ini, f_fin) VALUES
    (1, NULL, 1, 'Convencionales', 8.00, 8.00, '2010-01-01', NULL),
    (2, NULL, 1, 'Extras',         0.00, 4.00, '2010-01-01', NULL),
    (3, NULL, 2, 'Extras',         0.00, 8.00, '2010-01-01', NULL),
    (4, NULL, 3, 'Extras',         0.00, 8.00, '2010-01-01', NULL);
INSERT IGNORE INTO horas_convenio_dias (id_hora_convenio_dia, id_hora_conv, id_dia_semana) VALUES
    (1, 1, 1), (2, 1, 2), (3, 1, 3), (4, 1, 4), (5, 1, 5);

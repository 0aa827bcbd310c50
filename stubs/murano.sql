-- Stand-in for the ERP schema `murano` (tables owned by another system, not by ControlDeHoras).
-- Only the two tables and the columns ControlDeHoras reads (Subcontratas*.vb); no data rows.
-- Load into a database named `murano` on the same server, before db/schema.sql
-- (intranet.murano_Proveedores is a view on murano.murano_Proveedores).

SET NAMES utf8mb4;

-- suppliers; CodigoEmpresa 1001 / empresas.cod_empresa_murano (fallback 1003) select the ERP company
CREATE TABLE IF NOT EXISTS murano_Proveedores (
    CodigoEmpresa   INT(11)      NOT NULL,
    CodigoProveedor VARCHAR(15)  NOT NULL,
    IdProveedor     VARCHAR(36)  NOT NULL,
    RazonSocial     VARCHAR(255) NOT NULL,
    PRIMARY KEY (CodigoEmpresa, CodigoProveedor),
    KEY idx_idproveedor (IdProveedor)
) ENGINE=InnoDB DEFAULT CHARSET=utf8mb4 COLLATE=utf8mb4_general_ci;

-- purchase-order headers; estado 0 = open
CREATE TABLE IF NOT EXISTS murano_CabeceraPedidoProveedor (
    IdPedidoPro     VARCHAR(36) NOT NULL,
    CodigoEmpresa   INT(11)     NOT NULL,
    EjercicioPedido SMALLINT(6) NOT NULL,
    SeriePedido     VARCHAR(10) NOT NULL,
    NumeroPedido    INT(11)     NOT NULL,
    CodigoProveedor VARCHAR(15) NOT NULL,
    estado          TINYINT(4)  NOT NULL DEFAULT 0,
    PRIMARY KEY (IdPedidoPro)
) ENGINE=InnoDB DEFAULT CHARSET=utf8mb4 COLLATE=utf8mb4_general_ci;

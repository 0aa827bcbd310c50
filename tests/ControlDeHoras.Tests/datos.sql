-- Shared test data, loaded into intranet and Preproduccion over the schema and db/user.sql.
-- Ids 1-99 are shared; each test class adds its own rows with ids of its own range.
INSERT IGNORE INTO delegaciones (id_delegacion, delegacion, id_empresa, is_permitido_crear_asuntos) VALUES (1, 'Bilbao', 1, 1), (2, 'Vitoria', 1, 1);
INSERT IGNORE INTO relacion_empleado_delegacion (cod_empleado, id_delegacion) VALUES (1, 1), (1, 2);
INSERT IGNORE INTO cuentas_cotizacion (id_cuenta_cotizacion, cuenta_cotizacion, id_empresa, id_delegacion) VALUES (1, '48/1234567/01', 1, 1);
INSERT IGNORE INTO centros_cotizacion (id_centro_cotizacion, centro_cotizacion, cod_empresa, id_cuenta_cotizacion) VALUES (1, 'Cotización Bilbao', '1', 1);
INSERT IGNORE INTO centros_trabajo (id_centro_trabajo, centro_trabajo, cod_empresa, id_delegacion) VALUES (1, 'Centro Bilbao', '1', 1), (2, 'Centro Vitoria', '1', 2);
INSERT IGNORE INTO contratos (cod_contrato, tipo_contrato, duracion, jornada) VALUES ('100', 'CONTRATO INDEFINIDO', 'Indefinido', 'Completa');
INSERT IGNORE INTO divisiones (id_division, division, cod_division) VALUES (1, 'Mantenimiento', 'MT');
INSERT IGNORE INTO empleados (cod_empleado, cod_RRHH, nombre, apellidos, nombre_completo, email, is_activo_doraemon) VALUES
    (2, '2', 'Ana', 'García López', 'GARCÍA LÓPEZ, ANA', 'ana@solvirel-e.com', 1),
    (3, '3', 'Jon', 'Etxeberria', 'ETXEBERRIA, JON', 'jon@solvirel-e.com', 1),
    (4, '4', 'Luis', 'Pérez', 'PÉREZ, LUIS', 'luis@solvirel-e.com', 0);
INSERT IGNORE INTO historico_contratos (id_historico_contrato, cod_empleado, id_centro_cotizacion, id_contrato, f_alta, f_baja, porcentaje_jornada, d_i, categoria_gestoria, oficio_gestoria) VALUES
    (1, 1, 1, '100', '2020-01-01', NULL, 100, 'I', 'Técnico', 'Ingeniero'),
    (2, 2, 1, '100', '2020-01-01', NULL, 100, 'I', 'Oficial 1ª', 'Electricista'),
    (3, 3, 1, '100', '2020-01-01', NULL, 100, 'I', 'Oficial 2ª', 'Mecánico');
INSERT IGNORE INTO contratos_centros_trabajo (id_contrato_centro_trabajo, id_historico_contrato, id_centro_trabajo, f_inicio, f_fin) VALUES
    (1, 1, 1, '2020-01-01', NULL), (2, 2, 1, '2020-01-01', NULL), (3, 3, 2, '2020-01-01', NULL);
INSERT IGNORE INTO historico_contratos_condiciones (id_condicion, id_historico_contrato, num_condicion, f_ini_condicion, f_fin_condicion, d_i, coste_hn, coste_hen, coste_hef) VALUES
    (1, 2, 1, '2020-01-01', NULL, 'I', 20.00, 25.00, 30.00), (2, 3, 1, '2020-01-01', NULL, 'I', 18.00, 22.00, 27.00);
INSERT IGNORE INTO asuntos (id_asunto, asunto, estado_asunto_libro, id_division, id_delegacion_libro_asuntos, mtto_nobita, is_permitido_picar_horas, cliente) VALUES
    (1, 'BI2401', 'Abierto', 1, 1, 0, 1, 'Cliente Uno'), (2, 'VI2402', 'Abierto', 1, 2, 1, 1, 'Cliente Dos');
INSERT IGNORE INTO subasuntos (id_subasunto, id_asunto, subasunto, siglas_prev, siglas_post, nombre_subasunto, id_delegacion) VALUES
    (1, 1, 0, '', '', 'Obra principal', 1), (2, 1, 1, '', '', 'Ampliación', 1), (3, 2, 0, '', '', 'Mantenimiento', 2);

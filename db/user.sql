-- The demo user the README start command logs in with: demo@solvirel-e.com (password only in LDAP:
-- uid=demo,ou=people,dc=solvirel-e,dc=com / demopw, see db/servers.sh). Load after db/schema.sql.

SET NAMES utf8mb4;

-- login needs: empleados.email = user@domain, is_activo_doraemon = 1 and permission _acceso_nobita
INSERT IGNORE INTO empleados (cod_empleado, cod_RRHH, nombre, apellidos, nombre_completo, email, is_activo_doraemon)
VALUES (1, '1', 'Usuario', 'Demo', 'DEMO, USUARIO', 'demo@solvirel-e.com', 1);

-- every module-10 permission (_acceso_nobita, the other '_' slugs, and a1..j4 so each alert state can be chosen)
INSERT IGNORE INTO permission_user (permission_id, user_id)
    SELECT p.id, 1 FROM permissions AS p WHERE p.id_modulo = 10;

-- Inicio_form.getAlertas: a company (company 1, default) and one state row per alert (the alert's default state)
INSERT IGNORE INTO empleados_empresas_picajes (id, id_empleado, id_empresa, is_predeterminada)
VALUES (1, 1, 1, 1);

INSERT INTO empleados_estados_alertas_picajes (id_empleado, id_alerta_picaje, id_estado_alerta, id_empleado_crea, fh_creacion)
    SELECT 1, a.id_alerta_picaje, a.id_estado_alerta_defecto, NULL, NOW()
    FROM alertas_picajes AS a
    WHERE a.id_alerta_picaje NOT IN (SELECT x.id_alerta_picaje FROM empleados_estados_alertas_picajes AS x WHERE x.id_empleado = 1);

-- Catálogo Sistemas: bitácora de acciones que escribe FuncionesDebugeo.IngresarAccion.
CREATE TABLE Acciones (
    Etiqueta VARCHAR(100),
    Mensaje VARCHAR(1000),
    Fecha CHAR(8),
    Hora CHAR(6)
)

CREATE TABLE Usuarios (IdUsuario COUNTER CONSTRAINT indiceprim PRIMARY KEY, NomUsuario TEXT(50), Clave TEXT(64), TipoUsuario LONG, Admin LOGICAL, Equipo TEXT(64), Correo TEXT(128), Verificado LOGICAL, CodVerif TEXT(16), IdAlta LONG);
CREATE TABLE Materias (IdMateria COUNTER CONSTRAINT indiceprim PRIMARY KEY, Nombre TEXT(100), IdMaestro LONG, ValidarMateria TEXT(16), MaxEmpresas LONG);
CREATE TABLE MateriasRegistro (IdRegistro COUNTER CONSTRAINT indiceprim PRIMARY KEY, IdMateria LONG, IdAlumno LONG);

-- Stand-in for the host program's templates, read by the Jet stand-in as SQLite files:
-- bdAQT.0, the results database that ExportarResultsToBD copies into RESULTADOS.mdb, and
-- gdgescal0.mdb, the quality database of the pivot-chart workbook. Run by sqlite3 in the folder
-- that gets them (plantillas.targets).
.open bdAQT.0
CREATE TABLE ResulMensualHistor (CodElemento INTEGER, CodEscenario INTEGER, Annio INTEGER, Mes INTEGER, Valor DOUBLE, TipoDato INTEGER, CodDato INTEGER);
CREATE TABLE Escenarios (CodEscenario INTEGER, Nombre TEXT);
.open gdgescal0.mdb
CREATE TABLE Calidad (Contaminante TEXT, Fecha DATETIME, Elemento TEXT, Valor DOUBLE, Tipo TEXT);

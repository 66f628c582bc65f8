#!/usr/bin/env bash
# Builds every project, starts the stand-ins the tests need (PostgreSQL with the SQL Server stand-in, the
# services stand-in), gives the catalogs the schemas the parts ship, and runs every test.
set -euo pipefail
cd "$(dirname "$0")/.."
export MONO_IOMAP=all
dotnet build EnterpriseApplications.sln
stubs/SqlServer/start.sh
# The programs' catalogs: NOMINA_CFDI (006, and 005's tables that 007 uses too) and VELVALOR (002) start
# empty; DBSAC7 (010) keeps its rows, and its tables are made where missing.
for catalog in nomina_cfdi velvalor; do runuser -u postgres -- dropdb --force --if-exists $catalog; done
stubs/SqlServer/start.sh NOMINA_CFDI 006_saveXML/src/Sql/CFDI.sql 006_saveXML/src/Sql/ObtieneRecuperaCFDI.pgsql 005_PrivaVia/src/Database/PrivaVia.sql
stubs/SqlServer/start.sh VELVALOR 002_VELVALORMITETIXLauncher/src/Database/Schema.sql
stubs/SqlServer/start.sh DBSAC7 010_NorbeRia/Database/DBSAC7.sql
stubs/Services/start.sh
xvfb-run -a dotnet test EnterpriseApplications.sln

#!/usr/bin/env bash
# bash bancos.sh test   installs what is missing, starts MariaDB and the SQL Server login stand-in,
#                       builds, and runs the tests under xvfb-run.
# bash bancos.sh start  the same set-up, then starts the program on the user's display.
set -euo pipefail
cd "$(dirname "$0")"
export LANG=pt_PT.UTF-8 MONO_IOMAP=all DOTNET_CLI_TELEMETRY_OPTOUT=1 DOTNET_NOLOGO=1

if ! command -v mono >/dev/null || ! command -v mariadb >/dev/null || ! command -v xvfb-run >/dev/null; then
    apt-get update -qq
    DEBIAN_FRONTEND=noninteractive apt-get install -y -qq mono-complete mariadb-server xvfb xauth >/dev/null
fi

# MariaDB with the schema and the demo data (stubs/demo.sql creates only what is missing).
mariadb-admin ping >/dev/null 2>&1 || service mariadb start >/dev/null
mariadb < stubs/demo.sql

dotnet build BancosCALVITOR.slnx -nologo -v q -clp:ErrorsOnly

# The SQL Server login stand-in on 127.0.0.1:1433, unless it already listens.
if ! (exec 3<>/dev/tcp/127.0.0.1/1433) 2>/dev/null; then
    nohup mono stubs/SqlServer/bin/Debug/net48/SqlServer.exe > /tmp/bancos-sqlserver.log 2>&1 &
    for _ in $(seq 50); do (exec 3<>/dev/tcp/127.0.0.1/1433) 2>/dev/null && break; sleep 0.2; done
fi

case "${1:-}" in
test)
    mariadb -e "DROP DATABASE IF EXISTS calvitor_teste; CREATE DATABASE calvitor_teste CHARACTER SET utf8mb4;
                GRANT ALL ON calvitor_teste.* TO 'calvitor'@'%'; GRANT ALL ON calvitor_teste.* TO 'calvitor'@'localhost';"
    mariadb calvitor_teste < src/schema.sql
    runner="${NUGET_PACKAGES:-$HOME/.nuget/packages}/xunit.runner.console/2.9.3/tools/net48/xunit.console.exe"
    home=$(mktemp -d)
    set +e
    HOME="$home" xvfb-run -a mono "$runner" tests/bin/Debug/net48/BancosCALVITOR.Tests.dll -noappdomain -parallel none -xml "$home/resultado.xml"
    rc=$?
    set -e
    total=$(grep -o 'total="[0-9]*"' "$home/resultado.xml" | head -1 | tr -dc 0-9)
    falhas=$(grep -o 'failed="[0-9]*"' "$home/resultado.xml" | head -1 | tr -dc 0-9)
    echo "$((total - falhas)) passed, $falhas failed"
    exit $rc ;;
start)
    exec mono src/bin/Debug/net48/BancosCALVITOR.exe ;;
*)
    echo "usage: bash bancos.sh test|start" >&2; exit 2 ;;
esac

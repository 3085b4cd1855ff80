#!/bin/sh
# Starts the program on a machine without Jet (Linux, Mono), against the SQLite stand-in database.
# Usage: stubs/start.sh FOLDER
# Creates FOLDER/Main/cs_pub.mdb from stubs/cs_pub.sql when it is missing, records FOLDER as
# AlbenorPublicPath in the per-user registry as Mono keeps it (on Windows the host application's
# SaveSetting writes that value), then runs the built program under Mono.
set -e
here=$(cd "$(dirname "$0")" && pwd)
mkdir -p "$1/Main"
folder=$(cd "$1" && pwd)
[ -f "$folder/Main/cs_pub.mdb" ] || sqlite3 "$folder/Main/cs_pub.mdb" < "$here/cs_pub.sql"
FOLDER="$folder" csharp -e 'Microsoft.Win32.Registry.CurrentUser.CreateSubKey(@"Software\VB and VBA Program Settings\cpo.ini\OptionsDataFile").SetValue("AlbenorPublicPath", System.Environment.GetEnvironmentVariable("FOLDER"));'
exec mono "$here/../src/bin/Debug/net48/InsertICDCODETOMSACCESS1.exe"

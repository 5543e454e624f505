#!/usr/bin/env bash
# Starts the add-in in the Excel stand-in: the accounting stand-in first, then the host window.
# Under Mono the code's C:\ProgramData\... literals are relative paths: the host runs where
# C:/ProgramData is the machine-wide data folder (/usr/share under Mono).
set -e
cd "$(dirname "$0")/../.."
bash stubs/Accounting/start.sh
dotnet build stubs/ExcelHost/ExcelHost.vbproj -nologo -v q
repo=$(pwd); run=/var/tmp/tcaat-run
export PATH="$repo/stubs/Notepad:$PATH"  # the Notepad stand-in Tools > Import Log starts
mkdir -p "$run/C:"; ln -sfn /usr/share "$run/C:/ProgramData"; cd "$run"
TCAAT_LICENSING_URL=http://127.0.0.1:8766 MONO_IOMAP=all LC_ALL=en_IN.UTF-8 exec mono "$repo/stubs/ExcelHost/bin/Debug/net48/ExcelHost.exe"

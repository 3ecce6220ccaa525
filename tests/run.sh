#!/usr/bin/env bash
# Builds the solution (test projects included) and runs every test assembly under tests/ with
# xunit's console runner under Mono inside xvfb-run; prints the totals as "N passed, N failed".
set -u
cd "$(dirname "$0")/.."
export MONO_IOMAP=all
dotnet build AirportDesignEditor.sln -v:q -nologo || { echo "0 passed, 1 failed"; exit 1; }
packages="$(dotnet nuget locals global-packages -l | sed 's/^global-packages: //')"
runnerdir="$packages/xunit.runner.console/2.9.3/tools/net48"
passed=0; failed=0; status=0
for project in $(dotnet sln AirportDesignEditor.sln list | tr '\\' / | grep -E '^tests/.*\.(cs|vb)proj$'); do
    name="$(basename "${project%.*}")"
    dll="$(dirname "$project")/bin/$name.dll"
    [ -f "$dll" ] || dll="$(dirname "$project")/bin/$name.exe"
    xml="$(dirname "$project")/bin/$name.results.xml"
    rm -f "$xml"
    # The runner runs from the test's own folder, so that the program's folder (Application.StartupPath)
    # is the one holding the data files the build copied there.
    cp -n "$runnerdir"/* "$(dirname "$dll")/"
    timeout -k 10 600 xvfb-run -a -s "-screen 0 1280x1024x24" mono "$(dirname "$dll")/xunit.console.exe" "$dll" -noshadow -parallel none -xml "$xml" || status=1
    if [ -f "$xml" ]; then
        read -r p f < <(python3 -c "import sys,xml.etree.ElementTree as E; a=E.parse(sys.argv[1]).getroot().find('assembly'); print(0, 1) if a is None else print(a.get('passed'), int(a.get('failed'))+int(a.get('errors')))" "$xml")
        passed=$((passed + p)); failed=$((failed + f))
    else
        failed=$((failed + 1)); status=1
    fi
done
echo "$passed passed, $failed failed"
[ "$failed" -eq 0 ] && exit $status || exit 1

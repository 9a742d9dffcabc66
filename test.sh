#!/usr/bin/env bash
# Builds every project in Build.sln into out/ and runs every test assembly under Mono and Xvfb.
# The last line is "N passed, N failed"; the exit code is non-zero when anything failed.
set -u
cd "$(dirname "$0")"
export MONO_IOMAP=all
# Mono reads file names and arguments in the locale's character set; the subassemblies' Korean names need UTF-8.
export LC_ALL=C.UTF-8
# The registry values a test writes go into out/, so no test needs to write /etc/mono/registry.
export MONO_REGISTRY_PATH="$PWD/out/registry"
passed=0 failed=0
if ! dotnet build Build.sln -nologo -clp:ErrorsOnly -m:2; then
  echo "build failed"
  echo "0 passed, 1 failed"
  exit 1
fi
runner=$(ls "${NUGET_PACKAGES:-$HOME/.nuget/packages}"/xunit.runner.console/2.9.3/tools/net48/xunit.console.exe)
mkdir -p out/test-results
# The tests run with a home and a temporary folder of their own in out/, so Mono's file-dialog history
# and the files other programs leave in /tmp do not reach them.
rm -rf out/home out/tmp && mkdir -p out/home out/tmp
for dll in tests/*.Tests/bin/*.Tests.dll; do
  [ -e "$dll" ] || continue
  name=$(basename "$dll" .dll)
  xml="out/test-results/$name.xml"
  rm -f "$xml"
  # Mono's unload of a test domain now and then hangs on its timer thread after the tests have finished
  # (no result is written then): such an assembly runs once more.
  for try in 1 2; do
    HOME="$PWD/out/home" TMPDIR="$PWD/out/tmp" timeout 300 xvfb-run -a mono "$runner" "$dll" -noshadow -parallel none -xml "$xml"
    [ -s "$xml" ] && break
  done
  if [ -s "$xml" ]; then
    p=$(grep -o '<assembly [^>]*' "$xml" | grep -o ' passed="[0-9]*"' | grep -o '[0-9]*')
    f=$(grep -o '<assembly [^>]*' "$xml" | grep -o ' failed="[0-9]*"' | grep -o '[0-9]*')
    e=$(grep -o '<assembly [^>]*' "$xml" | grep -o ' errors="[0-9]*"' | grep -o '[0-9]*')
    passed=$((passed + ${p:-0})); failed=$((failed + ${f:-0} + ${e:-0}))
  else
    echo "$name: the runner wrote no result"
    failed=$((failed + 1))
  fi
done
# The failed tests by name, with the first lines of their messages and stacks, so the end of the log tells
# which they are and why.
python3 - out/test-results/*.xml <<'EOF'
import sys, xml.etree.ElementTree as ET
for results in sys.argv[1:]:
    for test in ET.parse(results).iter('test'):
        if test.get('result') == 'Fail':
            print('failed: ' + test.get('name'))
            for part, lines in (('message', 8), ('stack-trace', 6)):
                for line in (test.findtext('failure/' + part) or '').splitlines()[:lines]:
                    print('  ' + line)
EOF
echo "$passed passed, $failed failed"
[ "$failed" -eq 0 ]

#!/usr/bin/env bash
# Installs what PocketKitchenTimer needs, builds it, then runs the tests (./run.sh test) or starts
# the program (./run.sh start).
set -euo pipefail
cd "$(dirname "$0")"

need=()
command -v mono >/dev/null || need+=(mono-complete)
command -v xvfb-run >/dev/null || need+=(xvfb xauth)
[ -f /usr/share/wine/fonts/tahoma.ttf ] || need+=(fonts-wine)
command -v fc-cache >/dev/null || need+=(fontconfig)
if [ ${#need[@]} -gt 0 ]; then
    apt-get update
    DEBIAN_FRONTEND=noninteractive apt-get install -y "${need[@]}"
fi
# The labels use Tahoma; fonts-wine ships one outside fontconfig's folders.
if ! fc-list | grep -qi tahoma; then
    mkdir -p /usr/local/share/fonts
    ln -sf /usr/share/wine/fonts/tahoma.ttf /usr/share/wine/fonts/tahomabd.ttf /usr/local/share/fonts/
    fc-cache -f
fi

# Paths with backslashes reach their files; the iexplore.exe stand-in is found on PATH.
export MONO_IOMAP=all PATH="$PWD/stubs:$PATH"

case "${1:-start}" in
test)
    xvfb-run -a -s "-screen 0 800x600x24" dotnet test tests
    ;;
start)
    dotnet build src -o build
    if [ -z "${DISPLAY:-}" ]; then
        Xvfb :99 -screen 0 800x600x24 &
        export DISPLAY=:99
        sleep 1
    fi
    exec mono build/PocketKitchenTimer.exe
    ;;
*)
    echo "usage: $0 test|start" >&2
    exit 2
    ;;
esac

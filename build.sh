#!/usr/bin/env bash
# ./build.sh test          builds everything that compiles and runs all tests (with the local servers)
# ./build.sh updatemanager lays out "build/2025fall BQF Quiz/" and starts UpdateManager there
# ./build.sh quizpro       lays out "build/2025fall BQF Quiz/" and starts QuizPro there
set -u
cd "$(dirname "$0")"
ROOT=$PWD
APPS=(001_UpdateManager/src/UpdateManager.vbproj 002_QuizPro/src/QuizPro.vbproj)
TESTS=(tests/UpdateManager.Tests/UpdateManager.Tests.vbproj tests/QuizPro.Tests/QuizPro.Tests.vbproj)
INSTALL="$ROOT/build/2025fall BQF Quiz"
export MONO_IOMAP=all

# A HOME of its own whose ALSA default device is null: without a sound card Mono's sound calls spin or hang.
sandbox_home() {
  export HOME="$ROOT/build/home"
  mkdir -p "$HOME"
  echo 'pcm.!default { type null }' > "$HOME/.asoundrc"
}

on_display() {
  if [ -n "${DISPLAY:-}" ]; then "$@"; else xvfb-run -a -s "-screen 0 1280x1024x24" "$@"; fi
}

build() {
  local p
  for p in "${APPS[@]}" "$@"; do
    dotnet build "$p" -c Release -nologo -v q || exit 1
  done
}

layout() {
  build
  mkdir -p "$INSTALL"
  local p
  for p in "${APPS[@]}"; do
    cp -r "$(dirname "$p")/bin/Release/net48/." "$INSTALL/"
  done
  local sql
  for sql in 002_QuizPro/src/Data/*.sql; do
    [ -f "$sql" ] || continue
    local db="$INSTALL/$(basename "${sql%.sql}")"
    [[ "$(basename "$db")" == *.* ]] || db="$db.datadb"
    rm -f "$db"
    sqlite3 "$db" < "$sql" || exit 1
  done
}

servers() {
  local s
  for s in tests/servers/*.sh; do
    [ -f "$s" ] && bash "$s" "$1"
  done
}

case "${1:-}" in
  test)
    build "${TESTS[@]}"
    XC="${NUGET_PACKAGES:-$HOME/.nuget/packages}/xunit.runner.console/2.9.3/tools/net48/xunit.console.exe"
    sandbox_home
    servers start
    trap 'servers stop' EXIT
    rc=0; total=0; failed=0; skipped=0
    for t in "${TESTS[@]}"; do
      name=$(basename "$t" .vbproj)
      # Mono's libgdiplus can crash the whole runner when a finalizer frees a font while fontconfig
      # is busy (double free in GdipDeleteFont); a run that ends without a summary, or hangs past
      # the time limit, is run again.
      for attempt in 1 2 3; do
        out=$(on_display timeout -k 10 300 mono "$XC" "$(dirname "$t")/bin/Release/net48/$name.dll" -noshadow 2>&1); trc=$?
        echo "$out"
        read -r tt e f s < <(echo "$out" | sed -n 's/.*Total: \([0-9]*\), Errors: \([0-9]*\), Failed: \([0-9]*\), Skipped: \([0-9]*\).*/\1 \2 \3 \4/p' | tail -1)
        [ -z "${tt:-}" ] && [ $attempt -lt 3 ] && { echo "(runner ended without a summary: run $((attempt + 1)))"; continue; }
        break
      done
      [ $trc -eq 0 ] || rc=1
      total=$((total + ${tt:-0})); failed=$((failed + ${f:-0} + ${e:-0})); skipped=$((skipped + ${s:-0}))
      [ -n "${tt:-}" ] || { failed=$((failed + 1)); rc=1; }
    done
    echo "$((total - failed - skipped)) passed, $failed failed"
    exit $rc
    ;;
  updatemanager|quizpro)
    layout
    sandbox_home
    exe=UpdateManager.exe; [ "$1" = quizpro ] && exe=QuizPro.exe
    cd "$INSTALL" && on_display mono "$exe"
    ;;
  *)
    sed -n '2,4p' "$0"; exit 2
    ;;
esac

#!/bin/bash
# Builds and runs the tests under Mono and Xvfb, with the pty mapping that the instrument
# stand-in's serial line needs (the tests start the stand-in themselves).
cd "$(dirname "$0")/.."
export MONO_CONFIG=$(bash stubs/mono-pty.sh) MONO_IOMAP=all
xvfb-run -a dotnet test tests/LabSoftView.Tests "$@"

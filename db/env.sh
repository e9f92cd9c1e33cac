# Settings of the suite's private database and runtime folder; sourced by the start commands and test.sh.
root=$(cd "$(dirname "${BASH_SOURCE[0]}")/.." && pwd)
export SUITE_PGPORT=${SUITE_PGPORT:-54320}
export SUITE_SCRATCH=${SUITE_SCRATCH:-$root/scratch}
export ODBCINI=$SUITE_SCRATCH/odbc.ini
export SUITE_RUNTIME=${SUITE_RUNTIME:-$root/runtime}
export MONO_IOMAP=all
export FONTCONFIG_FILE=${FONTCONFIG_FILE:-$SUITE_RUNTIME/fonts.conf}

#!/bin/bash
# Makes a one-mailbox migration batch against the directory and mail-store stand-ins, with the files the wizard writes
# (Master.dat, <KEY>.dat, <KEY>.mp: a MigrationPackage of the source user matched to the target user of the same name,
# source 2010 org -> target 2016 org), and seeds the source mailbox store with 3 folders and 5 messages (one with an attachment).
# Usage: mkbatch.sh <batch folder> [sAMAccountName, default alice]   (run after a build, with directory.sh started)
# Prints the package path; the worker takes it as <KEY>.NextItem (the console's claim):
#   mv <batch>/ALICE.mp <batch>/ALICE.NextItem; MONO_IOMAP=all xvfb-run -a mono bin/MigrationManagerProcess.exe '$$=<batch>/ALICE.NextItem'
# Env: ELLERIX_SOURCE_IP / ELLERIX_TARGET_IP (as directory.sh), MAPI_STORES_ROOT (as the Mapi.NET stand-in),
#      MERGE=1 keeps the target's existing mailbox (merge) instead of assigning the target database (reprovision / new mailbox).
set -e
BIN=$(cd "$(dirname "$0")/../../bin" && pwd)
BATCH=$(mkdir -p "$1" && cd "$1" && pwd); USER_NAME=${2:-alice}
export MK_BATCH=$BATCH MK_USER=$USER_NAME MK_SRC=${ELLERIX_SOURCE_IP:-127.0.0.2} MK_TGT=${ELLERIX_TARGET_IP:-127.0.0.3} MK_MERGE=${MERGE:-0}
HERE=$(cd "$(dirname "$0")" && pwd); cd "$BIN"
EXE=${TMPDIR:-/tmp}/mkbatch.$$.exe
mcs -nologo -out:"$EXE" -r:./System.DirectoryServices.dll -r:Ellerix.TORRADORCommon.dll -r:Ellerix.TORRADORCommon.DomainObjects.dll -r:Ellerix.CommonClasses.LDAP.dll -r:Mapi.NET.dll -r:Ellerix.CommonClasses.dll -r:Microsoft.VisualBasic.dll "$HERE/mkbatch.cs"
MONO_PATH=$BIN mono "$EXE"; rm -f "$EXE"

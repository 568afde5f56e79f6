#!/usr/bin/env bash
# Builds the wtsapi32 stand-in (libwtsapi32.so) and mono.config, which is Mono's own config with
# this stand-in's dllmap added; failure.exe is started with MONO_CONFIG pointing at it.
set -e
cd "$(dirname "$0")"
gcc -shared -fPIC -o libwtsapi32.so wtsapi32.c
{ sed '/<\/configuration>/d' /etc/mono/config; sed "s#@DIR@#$PWD#g" wtsapi32.config; } > mono.config

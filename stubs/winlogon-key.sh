#!/usr/bin/env bash
# Stand-in host setup: Windows always has HKLM\SOFTWARE\Microsoft\Windows NT\CurrentVersion\Winlogon,
# Mono's registry starts without it. This creates the key as an empty folder in Mono's machine
# store ($MONO_REGISTRY_PATH, else Mono's default /etc/mono/registry).
set -e
store="${MONO_REGISTRY_PATH:-/etc/mono/registry}"
mkdir -p "$store/LocalMachine/software/microsoft/windows nt/currentversion/winlogon"

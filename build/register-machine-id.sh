#!/usr/bin/env bash
# The host's part on Windows: HKLM\SOFTWARE\Microsoft\Cryptography\MachineGuid. Mono's registry
# lacks it, so this writes this machine's id there (as root, once). The program reads it as is.
set -euo pipefail
mid=$(cat /etc/machine-id)
guid="${mid:0:8}-${mid:8:4}-${mid:12:4}-${mid:16:4}-${mid:20:12}"
csharp -e "Microsoft.Win32.Registry.LocalMachine.CreateSubKey(@\"SOFTWARE\Microsoft\Cryptography\").SetValue(\"MachineGuid\", \"$guid\");"

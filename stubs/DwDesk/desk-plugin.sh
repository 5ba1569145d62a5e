#!/bin/sh
# Stand-in for the DocuWorks Desk plug-in host (a Desk DLL, not in the repo). It does the host's part only:
# writes pluginParameter.ini (and an empty pluginSetting.ini the first time) under the user's plug-in folder,
# starts eDocArrangement2Plugin.exe under Mono and returns its exit code. The program itself writes
# pluginSetting.ini ([<plugin id>] alwaysExecutable) when its settings are saved.
#
#   desk-plugin.sh setting <plugin id>            the Desk "plug-in settings" command
#   desk-plugin.sh exec <plugin id> <file>...     the plug-in button, with the files selected in Desk
#
# The folder is where the program looks: <ApplicationData>/BelvoRo/eDocArrangement2/plugin (Mono's ApplicationData
# is $XDG_CONFIG_HOME, else ~/.config). processId is this script's own process, as the host passes its own.
set -e
mode=$1 id=$2
[ $# -ge 2 ] && [ "$mode" = setting -o "$mode" = exec ] || { echo "usage: $0 setting|exec <plugin id> [file...]" >&2; exit 64; }
shift 2
dir=${XDG_CONFIG_HOME:-$HOME/.config}/BelvoRo/eDocArrangement2/plugin
mkdir -p "$dir"
[ -f "$dir/pluginSetting.ini" ] || : > "$dir/pluginSetting.ini"
{
	printf '[option]\nmode=%s\nprocessId=%s\n' "$mode" $$
	if [ "$mode" = setting ]; then
		printf 'commandName=%s\n' "$id"
	else
		printf '\n[pluggedin]\nps_pszFunction=%s\n\n[pluggedin.ps_pszFiles]\n' "$id"
		n=0
		for f in "$@"; do
			printf '%d=%s\n' $n "$(realpath "$f")"
			n=$((n + 1))
		done
	fi
} > "$dir/pluginParameter.ini"
exe=${EDOC_OUT:-$(dirname "$0")/../../out}/eDocArrangement2Plugin.exe
set +e
MONO_IOMAP=all mono "$exe"
exit $?

#!/bin/bash
# Builds everything and runs all tests, under a virtual display, with the serial port stand-in
# (COM5, COM6), inside a network namespace of the run's own: LocalServer binds the machine's
# first IPv4 address, so the namespace has a veth pair with a 10.x address (and a link whose
# name says wireless, for NetSelector).
set -e
cd "$(dirname "$0")/.."
dotnet build Backend.sln -nologo -v q
tools=$(ls -d ~/.nuget/packages/xunit.runner.console/2.9.3/tools/net472)
export MONO_IOMAP=all
exec unshare -n -m bash -e -c '
mount -t sysfs sysfs /sys
ip link set lo up
ip link add eth0 type veth peer name wireless0
ip addr add 10.77.0.1/24 dev eth0
ip link set eth0 up
ip link set wireless0 up
failed=0
for dll in Tests/*/bin/Debug/net48/*.Tests.dll; do
	dir=$(dirname "$dll")
	cp '"$tools"'/* "$dir"/
	# The runner runs the tests in its own process, with the config of the program under test.
	[ -f "$dll.config" ] && cp "$dll.config" "$dir/xunit.console.exe.config"
	(cd "$dir" && ../../../../../stubs/serial/with-ports.sh . COM5 COM6 -- xvfb-run -a mono xunit.console.exe "$(basename "$dll")" -noshadow -appdomains denied) || failed=1
done
exit $failed
'

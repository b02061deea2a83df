#!/bin/sh
# Host state that the phone has and Mono lacks: the registry key HKEY_CLASSES_ROOT\CLSID, and
# the folders \windows, \windows\startup and \windows\autostart (reached with MONO_IOMAP=all).
# Run as root, once.
mkdir -p /etc/mono/registry/ClassesRoot/clsid /windows/startup /windows/autostart

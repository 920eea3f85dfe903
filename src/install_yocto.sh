#!/bin/sh
# Installs the Yocto system from the SD card the board booted from onto its internal storage.
# Usage: install_yocto.sh -b <board> -t <type> -r emmc
#   -b, -t  pick the device tree <board>-<type>.dtb in the image folder
#   -r      the storage to install on; only emmc is handled
# The image folder is $IMGS (default /opt/images/Yocto).

while getopts "b:t:r:" opt; do
	case $opt in
		b) BOARD=$OPTARG ;;
		t) TYPE=$OPTARG ;;
		r) ROOTDEV=$OPTARG ;;
		*) echo "Usage: $0 -b <board> -t <type> -r emmc"; exit 1 ;;
	esac
done

if [ -z "$BOARD" ] || [ -z "$TYPE" ]; then
	echo "Usage: $0 -b <board> -t <type> -r emmc"
	exit 1
fi

case $ROOTDEV in
	emmc) exec sh "$(dirname "$0")/install_yocto_emmc.sh" "$BOARD-$TYPE.dtb" ;;
	*) echo "Unsupported root device: $ROOTDEV"; exit 1 ;;
esac

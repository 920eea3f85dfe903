#!/bin/sh
# Writes the Yocto system from the image folder onto the eMMC.
# Usage: install_yocto_emmc.sh <device tree file name>
# The image folder $IMGS (default /opt/images/Yocto) holds:
#   u-boot.imx       boot loader, written 1 KiB into the eMMC (i.MX6 boot offset)
#   rootfs.tar.gz    root file system, extracted into the single ext4 partition
#   <device tree>    copied into /boot of the new root file system
# Prints "<n> files extracted" while extracting and "Yocto installed successfully" at the end.
# Needs sfdisk, mkfs.ext4, tar (gzip) and awk on the board.

IMGS=${IMGS:-/opt/images/Yocto}
DTB=$1
MNT=/tmp/yocto_root

fail() {
	echo "Yocto installation failed: $1"
	exit 1
}

[ -n "$DTB" ] || fail "no device tree given"
for f in u-boot.imx rootfs.tar.gz "$DTB"; do
	[ -f "$IMGS/$f" ] || fail "$IMGS/$f not found"
done

# The eMMC is the mmcblk device with hardware boot partitions; an SD card has none.
EMMC=""
for d in /dev/mmcblk?; do
	[ -e "${d}boot0" ] && EMMC=$d
done
[ -n "$EMMC" ] || fail "no eMMC found"
PART=${EMMC}p1

echo "Installing Yocto on $EMMC"
umount ${EMMC}p* 2>/dev/null

# Clear the old partition table and boot loader, then make one Linux partition from 4 MiB on.
dd if=/dev/zero of=$EMMC bs=1M count=4 || fail "cannot clear $EMMC"
echo "8192,,L" | sfdisk $EMMC || fail "cannot partition $EMMC"
dd if="$IMGS/u-boot.imx" of=$EMMC bs=1K seek=1 conv=fsync || fail "cannot write the boot loader"
# Wait up to 5 s for the node of the new partition to appear.
for i in 1 2 3 4 5; do [ -b $PART ] && break; sleep 1; done
mkfs.ext4 -F -L rootfs $PART || fail "cannot format $PART"

mkdir -p $MNT
mount $PART $MNT || fail "cannot mount $PART"

# tar lists each file it writes; every 1000 files a progress line is printed.
rm -f /tmp/yocto_tar_failed
(tar -xzvf "$IMGS/rootfs.tar.gz" -C $MNT || touch /tmp/yocto_tar_failed) |
	awk 'NR % 1000 == 0 { print NR " files extracted"; fflush() } END { print NR " files extracted" }'
[ ! -e /tmp/yocto_tar_failed ] || { umount $MNT; fail "cannot extract the root file system"; }

mkdir -p $MNT/boot
cp "$IMGS/$DTB" $MNT/boot/ || { umount $MNT; fail "cannot copy $DTB"; }

sync
umount $MNT || fail "cannot unmount $PART"

echo "Yocto installed successfully"

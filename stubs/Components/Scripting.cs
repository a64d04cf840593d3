// Stand-in for the COM "Microsoft Scripting Runtime" FileSystemObject (scrrun.dll), which Mono
// cannot create. Drives are this machine's fixed filesystems: "/" is drive C, the others follow
// in mount order; size, readiness, type and serial number come from the filesystems themselves.
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Runtime.InteropServices;

namespace Scripting
{
    public enum DriveTypeConst { UnknownType = 0, Removable = 1, Fixed = 2, Remote = 3, CDRom = 4, RamDisk = 5 }

    [ComVisible(true), ProgId("Scripting.FileSystemObject")]
    public class FileSystemObject
    {
        public Drives Drives { get; } = new Drives();
    }

    public class Drives
    {
        private readonly Dictionary<string, Drive> byLetter = new Dictionary<string, Drive>();

        public Drives()
        {
            var mounts = DriveInfo.GetDrives().Where(d => d.DriveType == DriveType.Fixed || d.Name == "/")
                .OrderBy(d => d.Name == "/" ? 0 : 1).ToList();
            char letter = 'C';
            foreach (var d in mounts)
            {
                if (letter > 'Z') break;
                byLetter[letter.ToString()] = new Drive(letter.ToString(), d);
                letter++;
            }
        }

        public int Count => byLetter.Count;

        public Drive this[object letter]
        {
            get
            {
                string key = letter.ToString().Substring(0, 1).ToUpperInvariant();
                if (!byLetter.TryGetValue(key, out var drive))
                    throw new System.ArgumentException("Device unavailable");
                return drive;
            }
        }
    }

    public class Drive
    {
        private readonly DriveInfo info;

        internal Drive(string letter, DriveInfo info)
        {
            DriveLetter = letter;
            this.info = info;
        }

        public string DriveLetter { get; }
        public bool IsReady => info.IsReady;
        public DriveTypeConst DriveType => DriveTypeConst.Fixed;
        public double TotalSize => info.TotalSize;

        public int SerialNumber
        {
            get
            {
                Mono.Unix.Native.Syscall.statvfs(info.RootDirectory.FullName, out var stat);
                return unchecked((int)(stat.f_fsid ^ (stat.f_fsid >> 32)));
            }
        }
    }
}

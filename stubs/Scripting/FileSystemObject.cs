// Stand-in for the Windows Scripting Runtime (scrrun.dll): Scripting.FileSystemObject and
// TextStream over System.IO, with the members the code calls. CreateObject("Scripting.FileSystemObject")
// finds the class by its ProgId.
using System.Collections.Generic;
using System.IO;
using System.Runtime.InteropServices;
using System.Text;

namespace Scripting
{
    public enum IOMode { ForReading = 1, ForWriting = 2, ForAppending = 8 }
    public enum Tristate { TristateTrue = -1, TristateFalse = 0, TristateUseDefault = -2 }

    [ProgId("Scripting.FileSystemObject")]
    public class FileSystemObject
    {
        public TextStream CreateTextFile(string FileName, bool Overwrite = true, bool Unicode = false)
        {
            if (!Overwrite && File.Exists(FileName)) throw new IOException("File already exists");
            File.WriteAllText(FileName, "");
            return new TextStream(FileName, Unicode ? Encoding.Unicode : Encoding.Default, false);
        }

        public TextStream OpenTextFile(string FileName, IOMode IOMode = IOMode.ForReading, bool Create = false, Tristate Format = Tristate.TristateFalse)
        {
            var enc = Format == Tristate.TristateTrue ? Encoding.Unicode : Encoding.Default;
            if (IOMode != IOMode.ForReading && (IOMode == IOMode.ForWriting || !File.Exists(FileName)))
            {
                if (!Create && !File.Exists(FileName)) throw new FileNotFoundException(FileName);
                File.WriteAllText(FileName, "");
            }
            return new TextStream(FileName, enc, IOMode == IOMode.ForReading);
        }

        public bool FolderExists(string FolderSpec) => Directory.Exists(FolderSpec);
        public void CreateFolder(string Path) => Directory.CreateDirectory(Path);
        public void CopyFile(string Source, string Destination, bool OverWriteFiles = true) => File.Copy(Source, Destination, OverWriteFiles);
        public void DeleteFile(string FileSpec, bool Force = false)
        {
            if (!File.Exists(FileSpec)) throw new FileNotFoundException(FileSpec);
            File.Delete(FileSpec);
        }
        public void MoveFile(string Source, string Destination) => File.Move(Source, Destination);
    }

    // Holds no open file: a reading stream takes the lines when it is opened, a writing stream
    // appends each line, so a stream the code drops without Close leaves the file free.
    public class TextStream
    {
        readonly string path;
        readonly Encoding enc;
        readonly Queue<string> lines;
        internal TextStream(string path, Encoding enc, bool read)
        {
            this.path = path; this.enc = enc;
            if (read) lines = new Queue<string>(File.ReadAllLines(path, enc));
        }

        public bool AtEndOfStream => lines.Count == 0;
        public string ReadLine() => lines.Dequeue();
        public void WriteLine(string Text = "") => File.AppendAllText(path, Text + "\r\n", enc);
        public void Close() { }
    }
}

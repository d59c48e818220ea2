/*
 * Concrete log writer that gives each BaseLogWriter factory method a new provider object on every
 * request and passes autoArchiver to the base constructor. RequestStreamWriter and RequestDateTime
 * run on each write, so every log line gets its own writer and clock wrapper.
 */
using System.Diagnostics.CodeAnalysis;
using GallaTor.Config;
using GallaTor.Extensions;
using GallaTor.Wrappers;

namespace GallaTor.Common
{
    [ExcludeFromCodeCoverage]
    public class FileLogWriter : BaseLogWriter
    {
        public FileLogWriter(bool autoArchiver)
            : base(autoArchiver)
        {
        }


        protected override IDateTime RequestDateTime()
        {
            return new DateTimeProvider();
        }

        protected override IDirectoryInfo RequestDirectoryInfo(string path)
        {
            return new DirectoryInfoProvider(path);
        }
        protected override IFileInfo RequestFileInfo(string fileName)
        {
            return new FileInfoProvider(fileName);
        }

        protected override IMachineInfo RequestMachineInfo()
        {
            return new MachineInfo();
        }

        protected override IProgramInfo RequestProgramInfo()
        {
            return new ProgramInfo();
        }

        protected override IStreamWriter RequestStreamWriter()
        {
            return new StreamWriterProvider();
        }
    }
}

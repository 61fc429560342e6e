// Stand-in for the Windows scripting runtime's Scripting.FileSystemObject: called members only.
namespace Scripting
{
    public class FileSystemObject
    {
        /// <summary>
        /// The last part of a path, after its last separator (either kind).
        /// </summary>
        public string GetFileName(string Path)
        {
            return Path.Substring(Path.LastIndexOfAny(new[] { '/', '\\' }) + 1);
        }
    }
}

/*
 * Event data carrying a file path fixed at construction; FilePath is read-only, though subclasses
 * can change the protected field.
 */
using System;

namespace bribeLio.DesignCalculator.WallBracing.Interface.EventArgs
{
    public class FileArgumentEventArgs : System.EventArgs 
    {

        protected string _filePath;
        public string FilePath
        {
            get { return _filePath; }
        }

        public FileArgumentEventArgs(string path)
        {
            _filePath = path;
        }
    }
}

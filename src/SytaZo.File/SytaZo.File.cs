/*
 * An XmlDocument subclass that adds no behavior of its own.
 */
using System.Xml;
namespace SytaZo.File
{
    public class File : XmlDocument
    {
        /// <summary>
        /// Calls XmlDocument's parameterless constructor, giving an empty document.
        /// </summary>
        public File()
        {
        }
    }
}

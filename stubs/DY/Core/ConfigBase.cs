// Stand-in for the DY.Core library's configuration base: the whole [Serializable] object is saved to and
// loaded from one file.
using System;
using System.IO;
using System.Runtime.Serialization.Formatters.Binary;

namespace DY.Core.Configs
{
    [Serializable]
    public class ConfigBase
    {
        /// <summary>The object saved in the file, or null when it is missing or unreadable.</summary>
        public static object Load(string path)
        {
            try
            {
                using (FileStream stream = File.OpenRead(path))
                {
                    return new BinaryFormatter().Deserialize(stream);
                }
            }
            catch (Exception)
            {
                return null;
            }
        }

        public virtual bool Save()
        {
            return false;
        }

        public bool Save(string path)
        {
            try
            {
                using (FileStream stream = File.Create(path))
                {
                    new BinaryFormatter().Serialize(stream, this);
                }
                return true;
            }
            catch (Exception)
            {
                return false;
            }
        }
    }
}

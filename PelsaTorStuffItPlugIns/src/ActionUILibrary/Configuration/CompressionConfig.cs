/*
 * Holds compression choices (archive name, format, destination, quality, resize, JPG conversion,
 * encryption) and loads or saves them as one file under the application data folder through
 * ConfigurationSerializer. Both static methods build the same path, so what PutConfiguration
 * stores is what GetConfiguration reads back.
 */
using System.IO;

namespace PelsaTor.StuffItPlugIns.ActionUILibrary.Configuration
{
   public class CompressionConfig
   {
      public string archiveName = string.Empty;
      public string browseString = string.Empty;
      public int formatIndex;
      public int destinationIndex;
      /// <summary>
      /// Default quality for a fresh config, used whenever no stored file loads.
      /// </summary>
      public int qualityLevel = 12;
      public bool resizeFiles;
      public bool converToJPG;
      public bool encrypt;
      public int resizeIndex;
      public double resizeTo;

      public static CompressionConfig GetConfiguration()
      {
         CompressionConfig config = null;
         string configFilePath = Path.Combine(GlobalDS.Instance.ApplicationDataPath, 
                                             ApplicationSettingsManager.CompressionFile);
         if (File.Exists(configFilePath))
         {
            config = (CompressionConfig)ConfigurationSerializer.LoadConfiguration(typeof(CompressionConfig), configFilePath);
         }
         // Covers both a missing file and a load that returns null, so callers never receive null.
         if (config == null)
            config = new CompressionConfig();
         return config;
      }
      public static bool PutConfiguration(CompressionConfig config)
      {
         bool configurationStored = false;

         // A null config writes nothing and reports false.
         if (config != null)
         {
            string configFilePath = Path.Combine(GlobalDS.Instance.ApplicationDataPath,
                                                 ApplicationSettingsManager.CompressionFile);

            configurationStored = ConfigurationSerializer.SaveConfiguration(typeof(CompressionConfig), config, configFilePath);
         }
         return configurationStored;
      }
   }
}

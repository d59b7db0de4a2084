/*
 * Gives paths under CFG access to a document's active configuration. NAME returns the
 * configuration's name, and PROP returns an indexer over its custom properties.
 */
using SybeTia.Decoder.Interfaces;
using System;
using System.Text;

namespace SybeTia.Decoder.Models.SW
{
    public class MCD_SW_Documents_Configurations
    {
        [Attributes.MCDIgnoreProperty]
        public IMCD_SW_DocWithConfigs DocWithConfigs { get; set; }
        public MCD_SW_Documents_Configurations(IMCD_SW_DocWithConfigs doc)
        {
            DocWithConfigs = doc;
        }

        public MCD_SW_Documents_Configurations_Properties PROP
        {
            get
            {
                return new MCD_SW_Documents_Configurations_Properties(this);
            }
        }

        public string NAME
        {
            get
            {
                try
                {
                    return DocWithConfigs.SwModel.ConfigurationManager.ActiveConfiguration.Name;
                }
                catch (Exception ex)
                {
                    // Any failure reaching the active configuration is rethrown with the original
                    // as its inner exception. The path resolver catches it and yields an empty
                    // string.
                    throw new Exception("Error getting active configuration name", ex);
                }
            }
        }
    }
}

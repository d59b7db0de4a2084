/*
 * Reads a custom property of a document's active configuration by name. The resolver uses this
 * indexer for the final path segment after CFG.PROP.
 */
using SybeTia.Decoder.Models.SW;
using System.Text;

namespace SybeTia.Decoder
{
    public class MCD_SW_Documents_Configurations_Properties
    {
        [Attributes.MCDIgnoreProperty]
        private MCD_SW_Documents_Configurations Doc { get; set; }
        public MCD_SW_Documents_Configurations_Properties(MCD_SW_Documents_Configurations DocWithCfgsBase)
        {
            Doc = DocWithCfgsBase;
        }
        public string this[string propname]
        {
            get
            {
                string ValOut;
                string resEvalOut;

                bool Inherited;
                bool ResLinked;
                int res;
                // Passing false asks Get6 for uncached values. The string returned is the one Get6
                // writes to its fourth argument, and only a result of 2 returns it.
                res = Doc.DocWithConfigs.SwModel.ConfigurationManager.ActiveConfiguration.CustomPropertyManager.Get6(propname, false, out resEvalOut, out ValOut, out Inherited, out ResLinked);

                if (res == 2)// Value Resoved if I enterd 1 the value not resolved
                {
                    return ValOut;
                }
                else
                {
                    return string.Empty;
                }
            }
        }
    }
}

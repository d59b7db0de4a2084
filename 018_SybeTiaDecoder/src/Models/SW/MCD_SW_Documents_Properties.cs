/*
 * Reads a document's custom properties by name through an indexer, the final segment of a path
 * such as SW.DOC.PROP.X. It takes the manager from the model's Extension, not from the active
 * configuration as MCD_SW_Documents_Configurations_Properties does.
 */
using SybeTia.CCLib.Const;
using SybeTia.Decoder.Interfaces;
using SolidWorks.Interop.swconst;
using System.Text;

namespace SybeTia.Decoder.Models.SW
{
    public class MCD_SW_Documents_Properties
    {
        [Attributes.MCDIgnoreProperty]
        private IMCD_SW_Doc Doc { get; set; }
        public MCD_SW_Documents_Properties(IMCD_SW_Doc DocWithCfgsBase)
        {
            Doc = DocWithCfgsBase;
        }
        public string this[string propname]
        {
            get
            {
                // A document without a model reads every name as empty instead of throwing.
                if (Doc.SwModel is not null)
                {
                    string out_val;
                    string out_evaluated;

                    bool Inherited;
                    bool ResLinked;
                    int res;


                    res = Doc.SwModel.Extension.get_CustomPropertyManager("").Get6(propname, false, out out_evaluated, out out_val, out Inherited, out ResLinked);

                    // Only a resolved result returns text, and that text is the one Get6 writes to
                    // its fourth argument.
                    if (res == (int)swCustomInfoGetResult_e.swCustomInfoGetResult_ResolvedValue)// Value Resoved if I enterd 1 the value not resolved
                    {
                        return out_val;
                    }
                    else
                    {
                        return string.Empty;
                    }


                }
                return string.Empty;
            }
        }
    }
}

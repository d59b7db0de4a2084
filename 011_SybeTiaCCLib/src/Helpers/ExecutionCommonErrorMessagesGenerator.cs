using SybeTia.CCLib.Interface;
using SolidWorks.Interop.swconst;

namespace SybeTia.CCLib.Helpers
{
    /// <summary>
    /// Localised console messages shared by the tools.
    /// </summary>
    public static class ExecutionCommonErrorMessagesGenerator
    {
        public static string DefaultExceptionError(string message) =>
            $"{LocalesManager.CurrentLocale.SECTIONS.TOOLS.EXECUTION_ERROR_MESSAGE} {message}";

        public static string OnlyAvaiableOnSwDocuments(IMCETool tool) =>
            OnlyAvaiableOnSwDocuments(tool.ToolData?.AvailabledInDocuments ?? []);

        public static string OnlyAvaiableOnSwDocuments(params swDocumentTypes_e[] documentTypes) =>
            $"{LocalesManager.CurrentLocale.SECTIONS.TOOLS.EXECUTION_ERROR_MESSAGE} {LocalesManager.CurrentLocale.SECTIONS.TOOLS.EXECUTION_ERROR_AVAILABLE_DOCUMENTS_MESSAGE} "
            + string.Join(", ", documentTypes.Where(t => t != swDocumentTypes_e.swDocNONE).Select(DocumentTitle));

        public static string DetectedFileType(swDocumentTypes_e documentType) =>
            $"{LocalesManager.CurrentLocale.SECTIONS.TOOLS.EXECUTION_DETECTED_TYPE_FILE_MESSAGE} {DocumentTitle(documentType)}";

        private static string DocumentTitle(swDocumentTypes_e documentType) => documentType switch
        {
            swDocumentTypes_e.swDocPART => LocalesManager.CurrentLocale.SECTIONS.TOOLS.PART_DOC_TITLE,
            swDocumentTypes_e.swDocASSEMBLY => LocalesManager.CurrentLocale.SECTIONS.TOOLS.ASSEMBLY_DOC_TITLE,
            swDocumentTypes_e.swDocDRAWING => LocalesManager.CurrentLocale.SECTIONS.TOOLS.DRAWING_DOC_TITLE,
            _ => documentType.ToString()
        };
    }
}

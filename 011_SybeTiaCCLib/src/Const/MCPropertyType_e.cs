using System;

namespace SybeTia.CCLib.Const
{
    /// <summary>
    /// Chooses the editor kind and value format a configurable property uses; None marks a property
    /// the user cannot configure.
    /// </summary>
    public enum MCPropertyType_e
    {
        /// <summary>
        /// This option is for properties that are not intended to be configurable by the user.
        /// </summary>
        None,
        /// <summary>
        /// This option is for properties that are boolean (true/false)
        /// E.x : true, false
        /// </summary>
        Boolean,
        /// <summary>
        /// This option is for properties that are Text.
        /// E.x : "My Text", "Hello World"
        /// </summary>
        Text,
        /// <summary>
        /// This option is for properties that are number (int).
        /// E.x : 123, 456, 789
        /// </summary>
        IntNumber,
        /// <summary>
        /// This option is for properties that are number (double).
        /// E.x : 123.456, 789.101
        /// </summary>
        Double,
        /// <summary>
        /// This option is for properties that are options (string array)
        /// E.x : ["Option1", "Option2", "Option3"]
        /// </summary>
        Option,
        /// <summary>
        /// This option is for properties that are file paths and want the user to open a path.
        /// E.x : "C:\\user\\files\\myfile.txt"
        /// </summary>
        OpenFilePath,
        /// <summary>
        /// This option is for properties that are file paths and want an save path.
        /// E.x : "C:\\user\\files\\myfile.txt"
        /// </summary>
        SaveFilePath,
        /// <summary>
        /// This option is for properties that are folder paths (usefull for save documents to file)
        /// E.x : "C:\\user\\files\\", "C:\\user\\files"
        /// </summary>
        FolderPath
    }
}

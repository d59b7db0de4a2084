/*
 * Disposable UI controller with a settable Guid, read-only search text, and async filter and open
 * hooks returning bool.
 */
using System;
using System.Threading.Tasks;

namespace SybeTia.CCLib.Interface
{
    public interface IMCUIControllerBase : IDisposable
    {
        public Guid Identifier { get; set; }
        public string SearchText { get; }

        public Task<bool> ApplyFilter(object filter);
        public Task<bool> OnOpen();

    }
}

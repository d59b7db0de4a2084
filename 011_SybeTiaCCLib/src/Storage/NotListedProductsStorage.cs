/*
 * Stores products keyed by the name of their enum member.
 */
using SybeTia.CLib.Const;
using SybeTia.CCLib.Models;

namespace SybeTia.CCLib.Storage
{
    public class NotListedProductsStorage : BaseStorage<NotListedProduct>
    {
        /// <summary>
        /// A value with no named member yields an empty key, so all such values share one entry.
        /// </summary>
        public override string GetItemId(NotListedProduct item)=> Enum.GetName(typeof(Products_e), item.Product) ?? "";

        protected override void UpdateItem(NotListedProduct existing, NotListedProduct updated)
        {
            existing.Product = updated.Product;
        }
    }
}

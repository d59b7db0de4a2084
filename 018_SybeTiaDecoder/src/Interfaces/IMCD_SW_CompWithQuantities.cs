using System;
using System.Text;

namespace SybeTia.Decoder.Interfaces
{
    /// <summary>
    /// Quantity rule: TOTAL_QUANTITY = QUANTITY × PARENT_TOTAL_QUANTITY.
    /// </summary>
    public interface IMCD_SW_CompWithQuantities
    {
        /// <summary>
        /// Get Quantity Of The Parent Of That Object[MUST BE LESS THAN OR EQUAL TO]
        /// </summary>
        int PARENT_TOTAL_QUANTITY { get; }
        /// <summary>
        /// Quantity Of The Object in Context Of PARENT_QUANTITY Variable
        /// </summary>
        int QUANTITY { get; }
        /// <summary>
        /// Total Coutn of That Component comes From Parent<br/>
        /// PARENT_TOTAL_QUANTITY x QUANTITY
        /// </summary>
        public int TOTAL_QUANTITY { get
            {
                // Example: 3 per assembly, assembly total 4 gives 12. No overflow check.
                return QUANTITY * PARENT_TOTAL_QUANTITY;
            } }
        
    }
}

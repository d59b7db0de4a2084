/*
 * Prints each product and license pair from the current device's licenses under
 * StorageManager.Instance.AUTH, then waits for a line of input and returns 0.
 */
using SybeTia.CCLib.Storage;
using SybeTia.CLib.Const;
using System;

namespace SybeTia.LicenseCheck
{
    public class Program
    {
        public static int Main(string[] args) 
        {
            Console.WriteLine("MC License check");

            foreach(var product in StorageManager.Instance.AUTH.CurrentDevice.Licenses)
            {
                Console.WriteLine($"Product: {product.Key}, License: {product.Value}");
            }


            // Holds the console window open until Enter is pressed.
            Console.ReadLine();
            return 0;
        }
    }
}

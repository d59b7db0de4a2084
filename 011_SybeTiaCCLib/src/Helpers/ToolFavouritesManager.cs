/*
 * Stores favourite tool ids as a JSON string array in one registry property through RegManager.
 * Add and Remove each read the whole array, change it and write it back. Read and Save swallow
 * errors, so callers get an empty list or a false result rather than an exception.
 */
using Newtonsoft.Json;
using System.Linq;
using System.Threading.Tasks;
using SybeTia.CCLib.Const;

namespace SybeTia.CCLib.Helpers
{
    public static class ToolFavouritesManager
    {
        public static async Task<string[]> GetAll()
        {
            return await Read();
        }

        /// <summary>
        /// An id already present is not added again, but the array is still rewritten and Save's
        /// result returned.
        /// </summary>
        public static async Task<bool> Add(string toolId)
        {
            var currentFavs = (await GetAll()).ToList();

            if (!currentFavs.Contains(toolId))
                currentFavs.Add(toolId);

            return await Save(currentFavs.ToArray());
        }

        public static async Task<bool> Remove(string toolId)
        {
            var currentFavs = (await GetAll()).ToList();

            // List.Remove drops only the first occurrence if the stored array holds duplicates.
            if (currentFavs.Contains(toolId))
                currentFavs.Remove(toolId);

            return await Save(currentFavs.ToArray());
        }

        /// <summary>
        /// When the stored JSON deserializes to null, the property is reset to "[]" and an empty
        /// array is returned. Any exception returns an empty array without writing.
        /// </summary>
        private static async Task<string[]> Read()
        {
            try
            {
                var favoritesString = RegManager.GetPropValue(MCRegKey_e.Favorites);

                var favoritesArray = JsonConvert.DeserializeObject<string[]>(favoritesString);

                if (favoritesArray == null)
                {
                    await Save(new string[0]);
                    return new string[0];
                }
                else
                {
                    return favoritesArray;
                }
            }
            catch (System.Exception)
            {
                return new string[0];
            }
        }

        /// <summary>
        /// Runs synchronously despite the async signature; returns false if serialization or the
        /// registry write throws.
        /// </summary>
        private static async Task<bool> Save(string[] favs)
        {
            try
            {
                var favoritesString = JsonConvert.SerializeObject(favs);
                RegManager.SetPropValue(MCRegKey_e.Favorites, favoritesString);
                return true;
            }
            catch (System.Exception)
            {
                return false;
            }
        }
    }
}

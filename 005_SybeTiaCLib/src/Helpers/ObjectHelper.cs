using SybeTia.CLib.Models;
using Newtonsoft.Json;
using System;
using System.Linq;
using System.Reflection;
using System.Runtime.CompilerServices;

namespace SybeTia.CLib.Helpers
{
	/// <summary>
	/// Provides helper methods for merging property values between objects of the same type.
	/// </summary>
	public static class ObjectHelper
	{
		/// <summary>
		/// Merges the specified properties from the source object into the target object.
		/// </summary>
		/// <remarks>If the specified property on the target already exists, it may be overwritten. Only
		/// the listed properties are copied; all other properties on the target remain unchanged.</remarks>
		/// <typeparam name="T">The type of the objects being merged.</typeparam>
		/// <param name="source">The source object from which property values are copied.</param>
		/// <param name="target">The target object into which property values are merged.</param>
		/// <returns>The target object after merging the specified properties from the source object.</returns>
		public static T MergeDataToTarget<T>(T source, T target)
		{
			// Proteção caso o objeto destino termine sendo null
			if (source == null || target == null)
				throw new ArgumentNullException("source or target");

			// Iterando pelas propriedades do objeto
			foreach (PropertyInfo property_info in typeof(T).GetProperties(BindingFlags.Public | BindingFlags.Instance)
				.Where(p => p.CanWrite && p.GetSetMethod() != null))
			{
				// Capturando os valores dos objetos origem e destino
				object source_value = property_info.GetValue(source);
				// A value is copied when the source value is non-null and differs from the target,
				// or when the property carries ForceClean. A null in the source therefore clears
				// the target only under ForceClean.
				object target_value = property_info.GetValue(target);

				// Garantir que o setter existe
				if (property_info.CanWrite && property_info.GetSetMethod() != null)
				{
					// Atualiza o valor apenas se o valor da origem for DIFERENTE do destino
					if ((source_value != null && source_value.Equals(target_value) == false)
						|| IsForceCleanSetted(property_info) == true)
						property_info.SetValue(target, source_value);
				}
			}

			// botando o destino atualizado no retorno do método
			return target;
		}
		/// <summary>
		/// The check uses "is", so it matches ForceClean and any attribute derived from it.
		/// </summary>
		private static bool IsForceCleanSetted(PropertyInfo property)
			{
			foreach (Attribute attribute in property.GetCustomAttributes())
				if (attribute is ForceClean)
					return true;

			return false;
			}

		public static T GetConvertedObject<T>(this object source)
			{
				// The object is converted by a JSON round trip. Reference loops are skipped
				// instead of throwing, and only members the serializer writes reach the result.
				return JsonConvert.DeserializeObject<T>(JsonConvert.SerializeObject(source, new JsonSerializerSettings()
				{
					ReferenceLoopHandling = ReferenceLoopHandling.Ignore
				}));
			}

		public static object GetPropertyValue(this object targetObject, string property)
		{
			// This is a case-sensitive lookup of a public property. Null is returned both for a
			// missing property and for a property whose value is null.
			var propertyInfo = targetObject.GetType().GetProperty(property);
			if (propertyInfo != null)
				return propertyInfo.GetValue(targetObject);

			return null;
		}
	}
}

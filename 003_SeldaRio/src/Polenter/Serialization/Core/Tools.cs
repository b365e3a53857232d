/*
 * Decides how the serializer classifies a type: as one simple value, or as an enumerable,
 * collection, dictionary or array, using interface assignability for the last group. It also
 * creates instances through Activator and wraps any failure in a CreatingInstanceException that
 * names the type's assembly-qualified name.
 */
using System;
using System.Collections;

namespace Polenter.Serialization.Core
{
    internal static class Tools
    {
        /// <summary>
        /// is this a primitive type i.e. string, datetime, numeric, guid...?
        /// </summary>
        public static bool IsSimple(Type type)
        {
            // special surrogates
            if (type == typeof(string))
                return true;
            // DateTime, TimeSpan, decimal and Guid are listed explicitly, as string is above,
            // because IsPrimitive reports false for each of them.
            if (type == typeof(DateTime))
                return true;
            if (type == typeof(TimeSpan))
                return true;
            if (type == typeof(decimal))
                return true;
            if (type == typeof(Guid))
                return true;

            // The subclass test also matches the concrete runtime classes that derive from Type,
            // not only a member declared exactly as Type.
            if (type == typeof(Type) || type.IsSubclassOf(typeof(Type)))
                return true;

            // Enums count as simple whatever their underlying type, since IsPrimitive is false for
            // an enum type.
            if (type.IsEnum)
                return true;

            // byte[] is treated as one value even though IsArray below would also be true for it.
            if (type == typeof(byte[]))
                return true;

            // This covers bool, char, the integer types, float, double, IntPtr and UIntPtr.
            return type.IsPrimitive;
        }


        /// <summary>
        /// is this a collection?
        /// </summary>
        public static bool IsEnumerable(Type type)
        {
            var ienumType = typeof(IEnumerable);
            // Any type implementing the non-generic IEnumerable matches, so string and byte[] are
            // both simple and enumerable.
            return ienumType.IsAssignableFrom(type);
        }

        public static bool IsCollection(Type type)
        {
            var collectionType = typeof(ICollection);
            // Only the non-generic ICollection is tested, so a type that implements just
            // ICollection<T> returns false.
            return collectionType.IsAssignableFrom(type);
        }

        public static bool IsDictionary(Type type)
        {
            var dictionaryType = typeof(IDictionary);
            return dictionaryType.IsAssignableFrom(type);
        }

        public static bool IsArray(Type type)
        {
            return type.IsArray;
        }

        public static object CreateInstance(Type type)
        {
            // A null type yields null instead of an exception.
            if (type == null)
                return null;

            try
            {
                var instance = Activator.CreateInstance(type);
                return instance;
            }
            catch (Exception exc)
            {
                // The original exception, for example one caused by a missing public parameterless
                // constructor, is kept as the inner exception.
                throw new CreatingInstanceException(
                    $"Error during creating an object. Please check if the type \"{type.AssemblyQualifiedName}\" has public parameterless constructor, or if the settings IncludeAssemblyVersionInTypeName, IncludeCultureInTypeName, IncludePublicKeyTokenInTypeName are set to true. Details are in the inner exception.", exc);
            }
        }
    }
}

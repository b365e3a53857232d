using System;
using System.IO;
using System.Linq;
using System.Reflection;
using Microsoft.VisualBasic.CompilerServices;

namespace SeldaRio.Tools
{
    public class ObjectTools
    {

        /// <summary>
        /// Copies public fields from one object to another
        /// </summary>
        /// <param name="source">The source Object</param>
        /// <param name="dest">The destination Object</param>
        /// <remarks>Source:http://www.vb2themax.com/HtmlDoc/Function/VB2TheMax/SuperReflection/FunctionsAndStatements/ObjectEx_CopyPropertiesTo.htm</remarks>
        public static void CopyPropertiesTo<T, U>(T source, U dest)
        {
            // Properties are read from the runtime types, not T and U, and matched by name where
            // the destination type accepts the source type.
            PropertyInfo[] sourceProps = source.GetType().GetProperties();
            PropertyInfo[] destProps = dest.GetType().GetProperties();
            foreach (PropertyInfo destProp in destProps)
            {
                if (destProp.CanWrite == true)
                {
                    foreach (PropertyInfo sourceProp in sourceProps)
                    {
                        if (sourceProp.CanRead == true)
                        {
                            if (destProp.Name == sourceProp.Name && destProp.PropertyType.IsAssignableFrom(sourceProp.PropertyType))
                            {
                                // Values are assigned as they are, so reference-typed properties
                                // end up shared between source and dest.
                                destProp.SetValue(dest, sourceProp.GetValue(source, null), null);
                            }
                            
                        }
                    }
                }
            }
        }
        /// <summary>
        /// Makes a copy of an object by serializing and deserializing it using Polenter/SharpSerializer
        /// </summary>
        /// <typeparam name="T">Implementation type need not be specified (omitted in function call)</typeparam>
        /// <param name="source">The object to be copied</param>
        /// <returns>A reference to the copy of the Object</returns>
        /// <remarks>Source:http://www.vb2themax.com/HtmlDoc/Function/VB2TheMax/SuperReflection/FunctionsAndStatements/ObjectEx_DeepCopy.htm
        /// Source:http://www.codeproject.com/Articles/37638/DeepCopy-of-objects-in-C</remarks>
        public static T DeepCopy<T>(T source)
        {
            Polenter.Serialization.SharpSerializer SharpSerializer1 = new Polenter.Serialization.SharpSerializer();
            
            System.IO.MemoryStream ms = new System.IO.MemoryStream();
            // Rewinding is needed because serializing leaves the stream positioned at its end.
            SharpSerializer1.Serialize(source, ms);
            ms.Position = 0;
            return Conversions.ToGenericParameter<T>(SharpSerializer1.Deserialize(ms));
        }
    }

}

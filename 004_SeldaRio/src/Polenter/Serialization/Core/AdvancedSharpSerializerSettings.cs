using System;
using System.Collections.Generic;
using Polenter.Serialization.Advanced;
using Polenter.Serialization.Advanced.Serializing;

namespace Polenter.Serialization.Core
{
  public class AdvancedSharpSerializerSettings
  {
    private PropertiesToIgnore _propertiesToIgnore;
    private IList<Type> _attributesToIgnore;

    #region ctor

    public AdvancedSharpSerializerSettings()
    {
      // The getter creates the list, so a new instance starts with exactly this attribute;
      // assigning AttributesToIgnore replaces the list and drops it.
      AttributesToIgnore.Add(typeof(ExcludeFromSerializationAttribute));
      RootName = "Root";
    }

    #endregion

    #region Properties

    /// <summary>
    /// properties that should be ignored during serilaization
    /// </summary>
    public PropertiesToIgnore PropertiesToIgnore
    {
      get
      {
        // Created on first read, so the getter never returns null, even after null was assigned.
        if (_propertiesToIgnore == null) _propertiesToIgnore = new PropertiesToIgnore();
        return _propertiesToIgnore;
      }
      set
      {
        _propertiesToIgnore = value;
      }
    }

    /// <summary>
    /// Attributes that are used to create the <see cref="PropertiesToSerialize.PropertiesToIgnore">PropertiesToIgnore</see> collection, "The ExcludeFromSerializationAttribute" is the last one of the list but the list shoud not be empty
    /// </summary>
    public IList<Type> AttributesToIgnore
    {
      get
      {
        // Reading after a null assignment yields a new empty list, without the default attribute.
        if (_attributesToIgnore == null) _attributesToIgnore = new List<Type>();
        return _attributesToIgnore;
      }
      set
      {
        _attributesToIgnore = value;
      }
    }

    /// <summary>
    /// used to set the root name 
    /// </summary>
    public string RootName
    {
      get;
      set;
    }

    /// <summary>
    /// Converts from/to type names of serialized objects e.g. you can use this to make type names compatible between 32/64 applications
    /// </summary>
    public ITypeNameConverter TypeNameConverter
    {
      get;
      set;
    }

    #endregion
  }
}

/*
 * Turns every member of an enum type into an item that holds the member, its integer value and its
 * readable text, so the members can be bound to lists in the user interface.
 */
using System;
using System.Collections.Generic;
using System.Linq;

namespace Lanterex
{
  public static class Enum<T> where T: System.Enum
  {
    public static List<BindableEnumValue> ToBindableEnumValues()
    {
      // Convert.ToInt32 throws for a member whose underlying value does not fit in an int.
      return System.Enum.GetValues(typeof(T)).Cast<System.Enum>()
        .Select(value => new BindableEnumValue
        {
          Value = value,
          BindableValue = Convert.ToInt32(value),
          Description = value.ToClearString()
        }).ToList();
    }
  }

  public class BindableEnumValue
  {
    public System.Enum Value { get; set; }

    public int BindableValue { get; set; }

    public string Description { get; set; }
  }
}

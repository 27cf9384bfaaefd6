/*
 * Base for these validation attributes. Each subclass must supply its error message, and
 * client-side validation adds nothing unless AddValidation is overridden.
 */
using Microsoft.AspNetCore.Mvc.ModelBinding.Validation;
using System.ComponentModel.DataAnnotations;

namespace Lanterex
{
  public abstract class ValidationAttributeBase : ValidationAttribute, IClientModelValidator
  {
    protected abstract string GetErrorMessage();

    public virtual void AddValidation(ClientModelValidationContext context)
    {
    }
  }
}

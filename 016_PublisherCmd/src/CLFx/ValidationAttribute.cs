/*
 * Base for attributes whose CreateValidator supplies the check that Parse runs on a property's
 * assigned value.
 */
using System;

namespace PublisherCmd.CLFx
{
    public abstract class ValidationAttribute : Attribute
    {
        public abstract IValidator CreateValidator();
    }
}

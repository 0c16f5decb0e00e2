/*
 * With no groups the parameter is always required; with comma-separated groups, at least one
 * member of each group must be given.
 */
using System;

namespace PublisherCmd.CLFx
{
    class RequiredAttribute : Attribute
    {
        public RequiredAttribute()
        {
        }

        public RequiredAttribute(string groups)
        {
            this.Groups = groups;
        }

        public string Groups { get; set; }
    }
}

/*
 * Turns raw command-line arguments into a typed options object. The constructor keeps the argument
 * array, RegisterVerb adds accepted verbs, and GetVerb checks the first argument against them.
 * Parse<T> does not use the stored array. It builds a case-insensitive name-to-value map from the
 * arguments it is given. It then enforces the required parameters and required groups declared by
 * attributes on T's public properties, and converts and validates each supplied value into a new
 * T.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Reflection;
using Utils.Collections;

namespace PublisherCmd.CLFx
{
    internal class CommandLineParser
    {
        private readonly string[] _args;
        /// <summary>
        /// Verbs are matched ignoring case, so "Update" passes GetVerb once "update" is registered.
        /// </summary>
        private readonly HashSet<string> _knownVerbs = new HashSet<string>(StringComparer.InvariantCultureIgnoreCase); 
        
         
        public CommandLineParser(string[] args)
        {
            _args = args;
        }

        public void RegisterVerb(string verb)
        {
            _knownVerbs.Add(verb);
        }

        /// <summary>
        /// Returns null for an empty argument list. Otherwise the first argument must be a
        /// registered verb, or InvalidOperationException is thrown; it is never treated as a
        /// parameter instead.
        /// </summary>
        public string GetVerb()
        {
            if (_args.Length > 0)
            {
                var detectedVerb = _args[0];
                if (_knownVerbs.Contains(detectedVerb))
                {
                    return detectedVerb;
                }
                throw new InvalidOperationException("Unknown verb");
            }
            return null; // No verb found
        }

        /// <summary>
        /// T needs a public parameterless constructor. Properties without ParameterAttribute are
        /// ignored and keep their defaults. Every required-parameter or conversion failure surfaces
        /// as an exception for the caller to report.
        /// </summary>
        public T Parse<T>(string[] args) where T : new()
        {
            var result = new T();
            var argsDictionary = new Dictionary<string, string>(StringComparer.InvariantCultureIgnoreCase);

            foreach (var arg in args)
            {
                // Splits at the first ':' or '=' only, so "/path:C:\mods" gives key "/path" and
                // value "C:\mods". A bare switch such as "-nologo" gives a single element and a
                // null value.
                var keyValue = arg.Split(new[] {':', '='}, 2);
                // Leading '/' and '-' are stripped, so "/id", "-id" and "--id" all become "id".
                // Dictionary.Add throws ArgumentException if the same name appears twice.
                argsDictionary.Add(keyValue[0].ToLower().TrimStart('/', '-'), keyValue.Length > 1? keyValue[1] : null);
            }

            {
                var type = typeof (T);
                var properties = type.GetProperties(BindingFlags.Instance | BindingFlags.Public);

                // Build a graph with required groups
                var requiredGroups = new HashSetDictionary<string, string>(() => new HashSet<string>(StringComparer.InvariantCultureIgnoreCase), StringComparer.InvariantCultureIgnoreCase);

                foreach (var property in properties)
                {
                    var parameter = property.GetCustomAttribute<ParameterAttribute>();
                    if (parameter != null)
                    {
                        var requireds = property.GetCustomAttributes<RequiredAttribute>();
                        // A RequiredAttribute with blank Groups makes the parameter mandatory by
                        // itself. One with Groups lists comma-separated group names, and the
                        // parameter becomes an alternative in each group; names are not trimmed,
                        // so "a, b" yields the group " b".
                        var requiredAbsolutely = requireds.Count(t => string.IsNullOrWhiteSpace(t.Groups)) > 0;
                        var required = requireds.Where(t => !string.IsNullOrWhiteSpace(t.Groups))
                            .SelectMany(t => t.Groups.Split(new[] {','}));

                        foreach (string group in required)
                        {
                            if (!requiredGroups.ContainsKey(@group))
                            {
                                requiredGroups.AddKey(@group);
                            }

                            requiredGroups[@group].Add(parameter.Name);
                        }

                        // Presence alone satisfies an absolute requirement, so "/id" with no value
                        // passes here even though a group check would reject it.
                        if (requiredAbsolutely && !argsDictionary.ContainsKey(parameter.Name))
                        {
                            throw new InvalidOperationException("Required parameter is missing: /" + parameter.Name);
                        }

                    }
                }
                
                foreach (var group in requiredGroups)
                {
                    // A group is met only when at least one member was supplied with a non-blank
                    // value. For example, a group {a, b} passes with "/b:x" but fails with only
                    // "/a" or "/a:".
                    if (!group.Value.Intersect(argsDictionary.Where(a => !string.IsNullOrWhiteSpace(a.Value)).Select(a => a.Key), StringComparer.InvariantCultureIgnoreCase).Any())
                    {
                        throw new InvalidOperationException("One of required parameter is missing: /" +string.Join(" or /", group.Value));
                    }
                }

                foreach (var property in properties)
                {
                    var parameter = property.GetCustomAttribute<ParameterAttribute>();
                    if (parameter != null  && argsDictionary.ContainsKey(parameter.Name))
                    {
                        // A null value means the argument had no ':' or '=' separator. An empty
                        // string, as from "/x:", is not null and goes on to conversion.
                        var emptyValue = argsDictionary[parameter.Name] == null;
                        // A bare boolean switch such as "/nologo" sets true, and validators are
                        // skipped on this path.
                        if (emptyValue && property.PropertyType == typeof(bool))
                        {
                            // set default value
                            property.SetValue(result, true);
                        } else
                        {
                            // bool.Parse accepts only "true" or "false" in any letter case. The
                            // numeric Parse calls throw on null, empty or out-of-range text, e.g.
                            // "/id:" for a ulong property. Property types other than these four
                            // keep their default but are still validated below.
                            if (property.PropertyType == typeof (bool))
                            {
                                property.SetValue(result, bool.Parse(argsDictionary[parameter.Name]));
                            } else if (property.PropertyType == typeof (int))
                            {
                                property.SetValue(result, int.Parse(argsDictionary[parameter.Name]));
                            }
                            else if (property.PropertyType == typeof(ulong))
                            {
                                property.SetValue(result, ulong.Parse(argsDictionary[parameter.Name]));
                            }
                            else if (property.PropertyType == typeof (string))
                            {
                                property.SetValue(result, argsDictionary[parameter.Name]);
                            }
                            
                            // Validators see the value just assigned, or the default for
                            // unsupported types. Any exception they throw propagates out of Parse.
                            var validationAttributes = property.GetCustomAttributes<ValidationAttribute>(true);
                            foreach (var validationAttribute in validationAttributes)
                            {
                                var validator = validationAttribute.CreateValidator();
                                validator.Validate(property.Name, property.PropertyType, property.GetValue(result));
                            }

                        }
                    }
                }
            }



            return result;
        }
    }
}

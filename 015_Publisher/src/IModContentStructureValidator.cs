/*
 * Validates a content folder against the given tags and item type.
 */
using System.Collections.Generic;

namespace Publisher
{
    public interface IModContentStructureValidator
    {
        IValidateResult Validate(string contentFolder, IEnumerable<string> tags, ArmaWorkshopItemType type);
    }
}

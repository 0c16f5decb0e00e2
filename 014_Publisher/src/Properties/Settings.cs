/*
 * Adds an empty public constructor to the generated settings class.
 */
namespace Publisher.Properties {
    
    
    internal sealed partial class Settings {
        
        public Settings() {
        }
    }
}

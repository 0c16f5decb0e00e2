/*
 * A statistics container with a name that ToString prints on its own line above the entries.
 */
namespace SteamLayerWrap
{
    using System;

    public class StatItemEventWrap : StatItemContainer
    {
        public StatItemEventWrap()
        {
        }

        public override string ToString()
        {
            // A null Name concatenates as an empty string, so the output then starts with a blank
            // line.
            return ((this.Name + Environment.NewLine) + base.ToString());
        }

        public string Name { get; set; }
    }
}

/*
 * Texture-list state handed between build tasks as their execute state.
 */
namespace AddonBuilder.Tasks {
    class BuildTaskContext {
        public string[] OriginalTexturesLstContent { get; set; }

        public string TextureLstToDelete { get; set; }
    }
}

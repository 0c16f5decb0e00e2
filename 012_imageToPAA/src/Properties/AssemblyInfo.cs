using System.Runtime.CompilerServices;

// The suite's tests drive formMain and its dialogs directly.
[assembly: InternalsVisibleTo("Tests")]

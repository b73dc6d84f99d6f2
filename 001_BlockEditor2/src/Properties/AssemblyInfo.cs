using System.Runtime.CompilerServices;

// The model's internal members (Params' block and parameter lists, the undo command) are tested.
[assembly: InternalsVisibleTo("BlockEditor2.Tests")]

// Part of a stand-in for the Office interop assemblies, written from this project's callers.

namespace Microsoft.Office.Core
{
    /// <summary>
    /// The host's record of a loaded add-in, passed to OnConnection. A host makes one and hands it
    /// over; the add-in stores itself in <see cref="Object"/> so that others can reach it.
    /// </summary>
    public class COMAddIn
    {
        /// <summary>The object the add-in exposes to other callers.</summary>
        public object Object { get; set; }
    }
}

// Part of a stand-in for the Office interop assemblies, written from this project's callers.
// The ribbon contracts: the add-in supplies its ribbon XML and receives controls and the ribbon.

namespace Microsoft.Office.Core
{
    /// <summary>Implemented by an add-in that supplies ribbon XML to its host.</summary>
    public interface IRibbonExtensibility
    {
        /// <summary>Returns the ribbon XML for the ribbon with the given id, or null.</summary>
        string GetCustomUI(string RibbonID);
    }

    /// <summary>The ribbon control that raised a callback.</summary>
    public interface IRibbonControl
    {
        /// <summary>The control's id from the ribbon XML.</summary>
        string Id { get; }

        /// <summary>The control's tag from the ribbon XML.</summary>
        string Tag { get; }
    }

    /// <summary>The loaded ribbon, handed to the add-in's onLoad callback.</summary>
    public interface IRibbonUI
    {
        /// <summary>Makes the host call every ribbon callback again.</summary>
        void Invalidate();
    }
}

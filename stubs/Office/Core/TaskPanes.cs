// Part of a stand-in for the Office interop assemblies, written from this project's callers.
// The custom task pane contracts: the host hands the add-in a factory that makes panes.

namespace Microsoft.Office.Core
{
    /// <summary>
    /// Where a custom task pane is docked in the host window. The add-in only passes values
    /// through, so no member is named here.
    /// </summary>
    public enum MsoCTPDockPosition
    {
    }

    /// <summary>Handles a pane's VisibleStateChange event; the argument is the pane itself.</summary>
    public delegate void CustomTaskPaneVisibleStateChangeHandler(CustomTaskPane pane);

    /// <summary>A task pane made by an <see cref="ICTPFactory"/>.</summary>
    public interface CustomTaskPane
    {
        /// <summary>The control shown inside the pane.</summary>
        object ContentControl { get; }

        bool Visible { get; set; }

        MsoCTPDockPosition DockPosition { get; set; }

        /// <summary>Raised after <see cref="Visible"/> changed.</summary>
        event CustomTaskPaneVisibleStateChangeHandler VisibleStateChange;
    }

    /// <summary>Makes custom task panes in the host.</summary>
    public interface ICTPFactory
    {
        /// <summary>
        /// Makes a pane that shows a new instance of the control registered under
        /// <paramref name="progId"/>, with the given title, in the active host window.
        /// </summary>
        CustomTaskPane CreateCTP(string progId, string title);
    }

    /// <summary>Implemented by an add-in that wants a task pane factory from its host.</summary>
    public interface ICustomTaskPaneConsumer
    {
        /// <summary>Called once by the host with its task pane factory.</summary>
        void CTPFactoryAvailable(ICTPFactory CTPFactoryInst);
    }
}

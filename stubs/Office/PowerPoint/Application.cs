// Part of a stand-in for the Office interop assemblies, written from this project's callers.

using System;
using Microsoft.Office.Core;
using Microsoft.Vbe.Interop;

namespace Microsoft.Office.Interop.PowerPoint
{
    /// <summary>
    /// A presentation program held in memory: presentations of slides whose shapes are pictures,
    /// text boxes, rectangles and groups. It starts with no presentation; a host makes one with
    /// <c>Presentations.Add()</c> or opens a saved one, and sets the selection with
    /// <c>Slide.Select()</c>, <c>Shape.Select()</c> or <c>Selection.Unselect()</c>. One window shows
    /// the active presentation. It raises no events.
    /// </summary>
    public class Application
    {
        private readonly Presentations presentations;
        private readonly DocumentWindow window;
        private readonly CommandBars commandBars;
        private readonly VBE vbe = new VBE();

        public Application()
        {
            presentations = new Presentations(this);
            window = new DocumentWindow(this);
            commandBars = new CommandBars(this);
        }

        public DocumentWindow ActiveWindow
        {
            get { return window; }
        }

        /// <summary>The presentation the window shows; null when none is open.</summary>
        public Presentation ActivePresentation
        {
            get { return window.Presentation; }
        }

        public Presentations Presentations
        {
            get { return presentations; }
        }

        /// <summary>The program's commands, run by their names.</summary>
        public CommandBars CommandBars
        {
            get { return commandBars; }
        }

        /// <summary>The macro editor and its project of code modules.</summary>
        public VBE VBE
        {
            get { return vbe; }
        }

        /// <summary>Runs a macro by name: the stand-in holds code but cannot run it, so this always throws.</summary>
        public object Run(string MacroName)
        {
            throw new NotSupportedException("Macros cannot run in this stand-in: " + MacroName);
        }

        /// <summary>
        /// What Copy put on the program's own clipboard: text, copies of shapes, or a copy of a
        /// slide. The system clipboard is not used.
        /// </summary>
        internal object Clipboard { get; set; }
    }

    /// <summary>Makes and opens presentations.</summary>
    public sealed class Presentations
    {
        private readonly Application application;
        private int lastNumber;

        internal Presentations(Application application)
        {
            this.application = application;
        }

        /// <summary>Makes an empty presentation named "Presentation" and a number, shown in the window.</summary>
        public Presentation Add()
        {
            lastNumber++;
            return Opened(new Presentation(application, "Presentation" + lastNumber), MsoTriState.msoTrue);
        }

        /// <summary>Opens a presentation that <see cref="Presentation.SaveAs"/> wrote.</summary>
        /// <param name="ReadOnly">Accepted and ignored: the stand-in writes only on SaveAs.</param>
        /// <param name="Untitled">Accepted and ignored.</param>
        /// <param name="WithWindow">msoFalse opens it without showing it in the window.</param>
        public Presentation Open(string FileName, MsoTriState ReadOnly, MsoTriState Untitled, MsoTriState WithWindow)
        {
            return Opened(Presentation.Read(application, FileName), WithWindow);
        }

        private Presentation Opened(Presentation presentation, MsoTriState withWindow)
        {
            if (withWindow != MsoTriState.msoFalse)
            {
                application.ActiveWindow.Show(presentation);
            }
            return presentation;
        }
    }

    /// <summary>The program's commands.</summary>
    public sealed class CommandBars
    {
        private readonly Application application;

        internal CommandBars(Application application)
        {
            this.application = application;
        }

        /// <summary>Runs a command by its name; the stand-in knows only "Paste".</summary>
        public void ExecuteMso(string idMso)
        {
            if (idMso != "Paste")
            {
                throw new NotSupportedException("The stand-in has no command " + idMso + ".");
            }
            application.ActiveWindow.Paste();
        }
    }
}

// Part of a stand-in for the Office interop assemblies, written from this project's callers.
// The macro editor's object model, reduced to a project of named code modules held in memory.

using System;
using System.Collections;
using System.Collections.Generic;
using System.Globalization;
using System.Text;

namespace Microsoft.Vbe.Interop
{
    /// <summary>The kind of a code component.</summary>
    public enum vbext_ComponentType
    {
        /// <summary>A standard code module.</summary>
        vbext_ct_StdModule = 1
    }

    /// <summary>The macro editor of an application.</summary>
    public class VBE
    {
        private readonly VBProject project = new VBProject();

        /// <summary>The project of the active document.</summary>
        public VBProject ActiveVBProject
        {
            get { return project; }
        }
    }

    /// <summary>A project of code components.</summary>
    public class VBProject
    {
        private readonly VBComponents components = new VBComponents();

        public VBComponents VBComponents
        {
            get { return components; }
        }
    }

    /// <summary>The code components of a project, counted from 1.</summary>
    public class VBComponents : IEnumerable
    {
        private readonly List<VBComponent> components = new List<VBComponent>();

        public int Count
        {
            get { return components.Count; }
        }

        /// <summary>The component with a name or at a position counted from 1.</summary>
        public VBComponent this[object index]
        {
            get
            {
                var name = index as string;
                if (name != null)
                {
                    VBComponent found = components.Find(component => component.Name == name);
                    if (found == null)
                    {
                        throw new ArgumentException("There is no component named '" + name + "'.", "index");
                    }
                    return found;
                }
                return components[Convert.ToInt32(index, CultureInfo.InvariantCulture) - 1];
            }
        }

        /// <summary>Adds an empty component named "Module" and the next free number.</summary>
        public VBComponent Add(vbext_ComponentType ComponentType)
        {
            string name;
            int number = 0;
            do
            {
                number++;
                name = "Module" + number.ToString(CultureInfo.InvariantCulture);
            }
            while (components.Exists(component => component.Name == name));
            var added = new VBComponent(name, ComponentType);
            components.Add(added);
            return added;
        }

        public void Remove(VBComponent VBComponent)
        {
            components.Remove(VBComponent);
        }

        public IEnumerator GetEnumerator()
        {
            return components.ToArray().GetEnumerator();
        }
    }

    /// <summary>A named code component and its code.</summary>
    public class VBComponent
    {
        private readonly CodeModule codeModule = new CodeModule();

        internal VBComponent(string name, vbext_ComponentType type)
        {
            Name = name;
            Type = type;
        }

        public string Name { get; set; }

        public vbext_ComponentType Type { get; private set; }

        public CodeModule CodeModule
        {
            get { return codeModule; }
        }
    }

    /// <summary>The code of a component. The code is kept as text; nothing runs it.</summary>
    public class CodeModule
    {
        private readonly StringBuilder code = new StringBuilder();

        /// <summary>Appends code, as lines, to the module.</summary>
        public void AddFromString(string code)
        {
            if (this.code.Length > 0 && !this.code.ToString().EndsWith("\n", StringComparison.Ordinal))
            {
                this.code.AppendLine();
            }
            this.code.Append(code);
        }
    }
}

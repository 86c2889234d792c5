// Part of a stand-in for the AntdUI package, written from how 003_RalmeRia uses it.

using System;

namespace AntdUI
{
    /// <summary>Carries the new state of a Radio or Checkbox.</summary>
    public class BoolEventArgs : EventArgs
    {
        public BoolEventArgs(bool value)
        {
            Value = value;
        }

        public bool Value { get; }
    }

    /// <summary>Carries a new integer, such as a Slider value or a Select index.</summary>
    public class IntEventArgs : EventArgs
    {
        public IntEventArgs(int value)
        {
            Value = value;
        }

        public int Value { get; }
    }

    /// <summary>Carries a new value that may be null, such as the selected item of a Select.</summary>
    public class ObjectNEventArgs : EventArgs
    {
        public ObjectNEventArgs(object value)
        {
            Value = value;
        }

        public object Value { get; }
    }
}

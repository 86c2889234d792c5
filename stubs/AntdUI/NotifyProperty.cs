// Part of a stand-in for the AntdUI package, written from how 003_RalmeRia uses it.

using System.ComponentModel;

namespace AntdUI
{
    /// <summary>Base for table row objects that report property changes.</summary>
    public abstract class NotifyProperty : INotifyPropertyChanged
    {
        public event PropertyChangedEventHandler PropertyChanged;

        protected void OnPropertyChanged(string propertyName)
        {
            PropertyChanged?.Invoke(this, new PropertyChangedEventArgs(propertyName));
        }
    }
}

/*
 * Represents a QuickGraph edge between two TwitterVertex objects that carries a text label, Info,
 * and raises PropertyChanged when the label changes so that a bound view can refresh it.
 */
using QuickGraph;
using System;
using System.ComponentModel;

namespace FacebookInfoBot.GUI.Presentation
{
    [System.Diagnostics.DebuggerDisplay("{Source.Name} -> {Target.Name}")]
    class TwitterEdge : Edge<TwitterVertex>, INotifyPropertyChanged
    {
        string info;
        public string Info
        {
            get { return info; }
            set
            {
                info = value;
                NotifyPropertyChanged("Info");
            }
        }

        /// <summary>
        /// Info is set through the property, but no handler can be attached during construction, so
        /// this first assignment raises nothing.
        /// </summary>
        public TwitterEdge(string info, TwitterVertex source, TwitterVertex target)
            : base(source, target)
        {
            Info = info;
        }

        #region Events
        public event PropertyChangedEventHandler PropertyChanged;
        void NotifyPropertyChanged(String info)
        {
            if (PropertyChanged != null)
            {
                PropertyChanged(this, new PropertyChangedEventArgs(info));
            }
        }
        #endregion
    }
}

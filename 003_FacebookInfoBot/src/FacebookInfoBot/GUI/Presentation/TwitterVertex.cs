/*
 * Describes a node shown in the graph view, made of plain text and flag properties plus two
 * display toggles. Only changes to ShowPicture and ShowJobTitle raise PropertyChanged, so only
 * those reach a bound view after construction.
 */
using System;
using System.ComponentModel;

namespace FacebookInfoBot.GUI.Presentation
{
    [System.Diagnostics.DebuggerDisplay("{Name}")]
    public class TwitterVertex : INotifyPropertyChanged
    {
        public string Name { get; set; }
        public string Subtitle { get; set; }
        public string CrawlInfo { get; set; }
        public bool IsFollowed { get; set; }
        public bool IsMain { get; set; }
        public string Image { get; set; }

        bool showPic = true;
        bool showJobTitle = true;

        /// <summary>
        /// The defaults describe a root node (name Root, empty subtitle and image, followed and
        /// main); MainViewModel overwrites these fields for other vertices.
        /// </summary>
        public TwitterVertex()
        {
            Name = "Root";
            Subtitle = Image = "";
            IsFollowed = IsMain = true;
        }

        /// <summary>
        /// Joins the name and IsFollowed with a hyphen, for example "Root-True" for a default
        /// vertex.
        /// </summary>
        public override string ToString()
        {
            return $"{Name}-{IsFollowed}";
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

        public bool ShowPicture
        {
            get
            {
                return showPic;
            }

            set
            {
                showPic = value;
                NotifyPropertyChanged("ShowPicture");
            }
        }

        public bool ShowJobTitle
        {
            get
            {
                return showJobTitle;
            }

            set
            {
                showJobTitle = value;
                NotifyPropertyChanged("ShowJobTitle");
            }
        }
    }
}

/*
 * Holds the graph the view displays: one root vertex linked to a list of other vertices, plus
 * display toggles and a layout name, all announced to the view through PropertyChanged. In single
 * mode, AddFriends fills the vertices list, and Redraw adds each vertex that is not yet in Graph
 * together with an edge from the root. InitRoot renames the root and re-adds it. AddMultiple
 * switches to multi mode and rebuilds the graph from a GraphInfo; Redraw then does nothing until
 * Reset clears the flag. A one-second timer re-announces the connectivity properties so that the
 * view re-reads them.
 */
using FacebookInfoBot.Entities;
using FacebookInfoBot.Management;
using QuickGraph;
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Runtime.InteropServices;
using System.Windows.Threading;

namespace FacebookInfoBot.GUI.Presentation
{
    class MainViewModel : INotifyPropertyChanged
    {
        /// <summary>
        /// Win32 wininet call that returns true when the system reports a connection; the flags
        /// written to Description are ignored.
        /// </summary>
        [DllImport("wininet.dll")]
        private extern static bool InternetGetConnectedState(out int Description, int ReservedValue);

        /// <summary>
        /// Static and shared by all instances; while it is null, OnDebug discards messages.
        /// </summary>
        public static ILogger Logger { get; set; }
        public static void OnDebug(string message)
        {
            if (Logger != null)
                Logger.WriteDebug(message);
        }

        /// <summary>
        /// The root vertex; InitRoot and Reset remove and re-add this same object rather than
        /// replacing it.
        /// </summary>
        TwitterVertex main = new TwitterVertex();
        /// <summary>
        /// Vertices from the latest AddFriends or AddMultiple call; the ShowPicture and
        /// ShowJobTitle setters push their values to each entry.
        /// </summary>
        List<TwitterVertex> vertices = new List<TwitterVertex>();
        /// <summary>
        /// Set by AddMultiple and cleared by Reset; while it is true, Redraw returns without
        /// touching the graph.
        /// </summary>
        bool multiMode = false;
        bool showPic = true;
        bool showJobTitle = true;
        /// <summary>
        /// Ticks every second to raise change notifications for the two connectivity properties.
        /// </summary>
        DispatcherTimer timer;
        
        public bool IsConnectedToInternet
        {
            get
            {
                int Desc;
                // Evaluated on each read, so each timer tick causes a fresh wininet query from any
                // bound view.
                return InternetGetConnectedState(out Desc, 0);
            }
        }

        /// <summary>
        /// True when Settings.ShowConnection is set; otherwise true only while no connection is
        /// reported, so the indicator appears when offline.
        /// </summary>
        public bool ShowInternetConnectivity
        {
            get
            {
                if (Settings.ShowConnection)
                    return true;
                else
                    return !IsConnectedToInternet;
            }
        }

        TwitterGraph graph;
        string layoutAlgorithmType;
        List<string> layoutAlgorithmTypes = new List<string>();

        public MainViewModel()
        {
            OnDebug("MainViewModel constructor");
            timer = new DispatcherTimer();
            timer.Interval = TimeSpan.FromSeconds(1);
            timer.Tick += timer_Tick;
            timer.Start();

            // Replaces the field-initializer vertex; ShowPicture reads showPic, which is still
            // true at this point.
            main = new TwitterVertex()
            { 
                Name = "Root",
                ShowPicture = this.ShowPicture,
                ShowJobTitle = showJobTitle,
                IsFollowed = true,
                IsMain = true,
                Image = ""
            };

            // Setting LayoutAlgorithmType calls Redraw, which returns early here because Graph is
            // still null.
            InitLayoutsAndTypes();
            LayoutAlgorithmType = "Circular";
            
            // The root is added without edges; Redraw later links each new vertex to it.
            Graph = new TwitterGraph();
            Graph.AddVertex(main);

            OnDebug("MainViewModel constructor finished.");
            // Re-assigning pushes the values to the root and to the still empty list, and raises
            // PropertyChanged for the view.
            ShowPicture = true;
            ShowJobTitle = true;
        }
        
        private void timer_Tick(object sender, EventArgs e)
        {
            NotifyPropertyChanged("IsConnectedToInternet");
            NotifyPropertyChanged("ShowInternetConnectivity");
        }
        
        /// <summary>
        /// Clears multi mode and the pending list but leaves any vertices and edges already in
        /// Graph; it only makes sure the root is present before Redraw.
        /// </summary>
        public void Reset()
        {
            multiMode = false;
            vertices.Clear();
            if (!Graph.ContainsVertex(main))
                Graph.AddVertex(main);

            Redraw();
        }

        public void AddMultiple(GraphInfo info)
        {
            multiMode = true;
            vertices.Clear();
            // Empties the graph, root included, removing vertices first and then any remaining
            // edges.
            Graph.RemoveVertexIf(v => { return true; });
            Graph.RemoveEdgeIf(e => { return true; });
            // Assigning the layout calls Redraw, which returns early because multiMode is already
            // true.
            LayoutAlgorithmType = "KK";
            foreach (Vertex v in info.Vertices)
            {
                vertices.Add(new TwitterVertex() 
                { 
                    Name = v.Name, 
                    Subtitle = v.Subtitle,
                    ShowPicture = ShowPicture,
                    ShowJobTitle = showJobTitle,
                    Image = v.Image,
                    IsFollowed = true,
                    IsMain = v.IsMain
                });
            }
            Graph.AddVertexRange(vertices);

            foreach (Edge e in info.Edges)
            {
                // Edge.From and Edge.To index info.Vertices, which vertices mirrors by order; for
                // example, From=0 and To=2 links the first vertex to the third. An index outside
                // the list throws ArgumentOutOfRangeException.
                AddEdge(vertices[e.From], vertices[e.To]);
            }
        }

        /// <summary>
        /// Replaces the pending list; null leaves it empty and skips Redraw. The new vertices reach
        /// the graph only through Redraw, which also links each of them to the root.
        /// </summary>
        public void AddFriends(SimpleEntity[] friends)
        {
            vertices.Clear();
            if (friends == null)
                return;

            OnDebug("Adding vertices, count = " + friends.Length);
            foreach (SimpleEntity f in friends)
            {
                vertices.Add(new TwitterVertex()
                {
                    Name = f.Name,
                    Subtitle = "",
                    ShowPicture = ShowPicture,
                    ShowJobTitle = showJobTitle,
                    Image = "",
                    IsFollowed = true,
                    IsMain = false
                });

                OnDebug("Vertext added, Name = " + f.Name);
            }
            Redraw();
        }

        /// <summary>
        /// These names are what LayoutAlgorithmTypes offers; Redraw and AddMultiple pick "Circular"
        /// and "KK" from them.
        /// </summary>
        private void InitLayoutsAndTypes()
        {
            layoutAlgorithmTypes.Add("BoundedFR");
            layoutAlgorithmTypes.Add("Circular");
            layoutAlgorithmTypes.Add("CompoundFDP");
            layoutAlgorithmTypes.Add("EfficientSugiyama");
            layoutAlgorithmTypes.Add("FR");
            layoutAlgorithmTypes.Add("ISOM");
            layoutAlgorithmTypes.Add("KK");
            layoutAlgorithmTypes.Add("LinLog");
            layoutAlgorithmTypes.Add("Tree");

            NotifyPropertyChanged("LayoutAlgorithmTypes");
        }

        /// <summary>
        /// Raising "Graph" lets bound views pick up a replaced graph instance.
        /// </summary>
        public TwitterGraph Graph
        {
            get { return graph; }
            set
            {
                graph = value;
                NotifyPropertyChanged("Graph");
            }
        }

        /// <summary>
        /// The root is taken out of Graph while its name and picture change, then added back and
        /// Redraw runs.
        /// </summary>
        public void InitRoot(User info)
        {
            Graph.RemoveVertex(main);
            main.Name = info.Name;
            main.Image = info.Picture;
            main.IsMain = true;
            main.Subtitle = "";
            Graph.AddVertex(main);
            OnDebug("Init root called with " + info);
            Redraw();
        }

        public void Redraw()
        {
            if (multiMode)
                return;
            if (Graph == null)
                return;

            OnDebug("Redraw called. Algorithm = " + LayoutAlgorithmType);

            // With one vertex or none, the layout is forced to Circular. The setter calls Redraw
            // again, and that inner call skips this branch because the type is already Circular.
            if (Graph.VertexCount <= 1 && LayoutAlgorithmType != "Circular")
                LayoutAlgorithmType = "Circular";

            // Only vertices missing from Graph are added, so repeated calls add no duplicate
            // vertices or root edges.
            foreach (TwitterVertex v in vertices)
            {
                if (!Graph.ContainsVertex(v))
                {
                    OnDebug("Adding vertext to graph, Name = " + v.Name);
                    Graph.AddVertex(v);
                    AddEdge(main, v);
                    OnDebug("Vertext added.");
                }
            }

            OnDebug(String.Format("Redraw finished. Graph contains {0} vertices", Graph.VertexCount));
        }

        /// <summary>
        /// The label reads "A follows B" with the source first, and the same text becomes the
        /// edge's Info.
        /// </summary>
        private void AddEdge(TwitterVertex from, TwitterVertex to)
        {
            string s = String.Format("{0} follows {1}", from.Name, to.Name);
            OnDebug("Adding edge, " + s);
            TwitterEdge edge = new TwitterEdge(s, from, to);
            Graph.AddEdge(edge);
        }

        /// <summary>
        /// The setter updates the root and the current list; vertices created later copy the
        /// current value when AddFriends or AddMultiple builds them.
        /// </summary>
        public bool ShowPicture
        {
            get
            {
                return showPic;
            }

            set
            {
                showPic = value;
                main.ShowPicture = value;
                foreach (TwitterVertex v in vertices)
                {
                    v.ShowPicture = value;
                }
                NotifyPropertyChanged("ShowPicture");
            }
        }

        /// <summary>
        /// AddFriends, AddMultiple and the constructor read the showJobTitle field directly, so new
        /// vertices take whatever value it holds then.
        /// </summary>
        public bool ShowJobTitle
        {
            get
            {
                return showJobTitle;
            }

            set
            {
                showJobTitle = value;
                main.ShowJobTitle = value;
                foreach (TwitterVertex v in vertices)
                {
                    v.ShowJobTitle = value;
                }
                NotifyPropertyChanged("ShowJobTitle");
            }
        }

        public List<string> LayoutAlgorithmTypes
        {
            get
            {
                return layoutAlgorithmTypes;
            }
        }

        /// <summary>
        /// Every assignment triggers Redraw, even if the value is unchanged.
        /// </summary>
        public string LayoutAlgorithmType
        {
            get { return layoutAlgorithmType; }
            set
            {
                layoutAlgorithmType = value;
                NotifyPropertyChanged("LayoutAlgorithmType");
                Redraw();
            }
        }

        #region Events
        public event PropertyChangedEventHandler PropertyChanged;
        /// <summary>
        /// Raises PropertyChanged only when a handler is attached.
        /// </summary>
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

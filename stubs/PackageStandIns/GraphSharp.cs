// Stand-in for GraphSharp, which the package registry does not serve. A layout renderer is not
// rebuilt: GraphLayout is a plain control that holds the graph and the name of its layout.
using System.Windows.Controls;

namespace GraphSharp.Controls
{
    public class GraphLayout<TVertex, TEdge, TGraph> : Control
    {
        public TGraph Graph { get; set; }

        public string LayoutAlgorithmType { get; set; }
    }
}

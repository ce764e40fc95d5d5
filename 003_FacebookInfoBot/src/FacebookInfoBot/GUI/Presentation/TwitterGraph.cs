/*
 * Defines a bidirectional QuickGraph graph fixed to TwitterVertex and TwitterEdge; its
 * constructors pass the parallel-edge and vertex-capacity options straight to the base.
 */
using QuickGraph;

namespace FacebookInfoBot.GUI.Presentation
{
    class TwitterGraph : BidirectionalGraph<TwitterVertex, TwitterEdge>
    {
        public TwitterGraph()
            : base() { }

        public TwitterGraph(bool allowParallelEdges)
            : base(allowParallelEdges) { }

        public TwitterGraph(bool allowParallelEdges, int vertexCapacity)
            : base(allowParallelEdges, vertexCapacity) { }
    }
}

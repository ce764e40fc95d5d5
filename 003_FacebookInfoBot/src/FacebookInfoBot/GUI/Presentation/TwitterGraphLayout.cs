/*
 * Binds the GraphSharp layout control to the TwitterVertex, TwitterEdge and TwitterGraph types.
 */
using GraphSharp.Controls;

namespace FacebookInfoBot.GUI.Presentation
{
    class TwitterGraphLayout : GraphLayout<TwitterVertex, TwitterEdge, TwitterGraph>
    {
        public TwitterGraphLayout() : base()
        {

        }
    }
}

using System.Collections.Generic;
using FacebookInfoBot.Entities;

namespace FacebookInfoBot.Management
{
    /// <summary>
    /// A friend with the folder that holds the photos saved for them.
    /// </summary>
    public class ExtendedUser
    {
        public User User { get; set; }
        public string PhotosDirectory { get; set; }
    }

    /// <summary>
    /// A whole graph to show at once; Edge.From and Edge.To index Vertices.
    /// </summary>
    public class GraphInfo
    {
        public List<Vertex> Vertices { get; set; }
        public List<Edge> Edges { get; set; }
    }

    public class Vertex
    {
        public string Name { get; set; }
        public string Subtitle { get; set; }
        public string Image { get; set; }
        public bool IsMain { get; set; }
    }

    public class Edge
    {
        public int From { get; set; }
        public int To { get; set; }
    }
}

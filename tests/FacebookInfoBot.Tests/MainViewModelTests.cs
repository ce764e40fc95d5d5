/*
 * Tests how MainViewModel builds its graph. A root user followed by friends gives edges labelled
 * "X follows Y". Loading a whole GraphInfo replaces the graph and makes later AddFriends calls add
 * nothing until Reset. xUnit makes a new class instance for each test, so every Fact starts with
 * an empty model.
 */
using System.Collections.Generic;
using System.Linq;
using FacebookInfoBot.Entities;
using FacebookInfoBot.GUI.Presentation;
using FacebookInfoBot.Management;
using Xunit;

public class MainViewModelTests
{
    readonly MainViewModel model = new MainViewModel();

    [Fact]
    public void InitRootAndAddFriends_LinkEachFriendFromTheNamedRoot()
    {
        model.InitRoot(new User { Name = "Ann", Picture = "ann.jpg" });
        // The friends are Users passed as a SimpleEntity array, since AddFriends takes
        // SimpleEntity items.
        model.AddFriends(new SimpleEntity[] { new User { Name = "Ben" }, new User { Name = "Cat" } });

        Assert.Equal(new[] { "Ann", "Ben", "Cat" }, model.Graph.Vertices.Select(v => v.Name).OrderBy(n => n));
        // Both lists are sorted before comparing, so the test doesn't depend on the order in which
        // vertices or edges were added.
        Assert.Equal(new[] { "Ann follows Ben", "Ann follows Cat" }, model.Graph.Edges.Select(e => e.Info).OrderBy(i => i));
        Assert.True(model.Graph.Vertices.Single(v => v.Name == "Ann").IsMain);
    }

    [Fact]
    public void AddMultiple_ReplacesTheGraph_AndResetLeavesMultiMode()
    {
        model.AddFriends(new[] { new SimpleEntity { Name = "Old" } });
        // Edge From and To are indexes into Vertices: From = 1, To = 0 is expected to read "B
        // follows A", so From is the follower.
        model.AddMultiple(new GraphInfo
        {
            Vertices = new List<Vertex> { new Vertex { Name = "A", IsMain = true }, new Vertex { Name = "B" } },
            Edges = new List<Edge> { new Edge { From = 1, To = 0 } }
        });
        Assert.Equal(new[] { "A", "B" }, model.Graph.Vertices.Select(v => v.Name).OrderBy(n => n));
        Assert.Equal("B follows A", model.Graph.Edges.Single().Info);
        Assert.Equal("KK", model.LayoutAlgorithmType);

        // After AddMultiple the model is expected to ignore AddFriends.
        model.AddFriends(new[] { new SimpleEntity { Name = "Ignored" } });
        Assert.DoesNotContain(model.Graph.Vertices, v => v.Name == "Ignored");

        model.Reset();
        model.AddFriends(new[] { new SimpleEntity { Name = "Dan" } });
        // No root was named after Reset, so the edge is expected to start from a default root
        // called "Root".
        Assert.Contains(model.Graph.Edges, e => e.Info == "Root follows Dan");
    }
}

/*
 * Tests object and type helpers: DeepClone copies an object graph that has a cycle, no
 * parameterless constructor and no Serializable attribute. GetExpressionName gives a lambda's
 * member name, GetImplementors and Types.InheritanceDepth inspect types, ResizeAs and ToByteArray
 * work on image streams, and SQL.Parameter builds parameters.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.Drawing;
using System.Drawing.Imaging;
using System.IO;
using System.Linq;
using System.Linq.Expressions;
using MilaLia.Core.Extensions;
using MilaLia.Core.Shared;
using Xunit;

namespace MilaLia.Core.Tests
{
    public class ObjectAndTypeTests
    {
        public class Node
        {
            public Node(string name) { Name = name; }   // no parameterless constructor, not [Serializable]
            public string Name { get; set; }
            public List<Node> Children { get; } = new List<Node>();
            public Node Parent { get; set; }
            public int[] Marks { get; set; }
        }

        [Fact]
        public void DeepClone_CopiesTheWholeGraph()
        {
            var root = new Node("root") { Marks = new[] { 1, 2 } };
            // Parent points back at root, which makes a cycle for DeepClone.
            var child = new Node("child") { Parent = root };
            root.Children.Add(child);

            var copy = root.DeepClone();

            Assert.NotSame(root, copy);
            Assert.Equal("root", copy.Name);
            Assert.NotSame(root.Children, copy.Children);
            Assert.NotSame(child, copy.Children[0]);
            // The copied child is a new object, not the original.
            Assert.Same(copy, copy.Children[0].Parent);          // the cycle points at the copy
            copy.Marks[0] = 9;
            // The array was copied too, so changing the copy leaves the original's marks alone.
            Assert.Equal(1, root.Marks[0]);
            // Cloning null gives null rather than throwing.
            Assert.Null(((Node)null).DeepClone());
        }

        private class Item { public string Nome { get; set; } public int Id { get; set; } }

        [Fact]
        public void GetExpressionName_GivesTheMemberName()
        {
            Expression<Func<Item, string>> nome = x => x.Nome;
            Expression<Func<Item, object>> id = x => x.Id;    // boxed: Convert(x.Id)
            Assert.Equal("Nome", nome.GetExpressionName());
            Assert.Equal("Id", id.GetExpressionName());
        }

        public interface IMarker { }
        public abstract class BaseMarker : IMarker { }
        public class DerivedMarker : BaseMarker { }
        public class DeeperMarker : DerivedMarker { }

        [Fact]
        public void Implementors_AndInheritanceDepth()
        {
            // Only the concrete implementors come back; the abstract BaseMarker is left out.
            var found = typeof(ObjectAndTypeTests).Assembly.GetImplementors(typeof(IMarker)).ToList();
            Assert.Equal(new[] { typeof(DeeperMarker), typeof(DerivedMarker) }, found.OrderBy(t => t.Name));
            Assert.Equal(0, Types.InheritanceDepth(typeof(object)));
            // Depth counts base types up to object: DerivedMarker, BaseMarker, object gives 2.
            Assert.Equal(2, Types.InheritanceDepth(typeof(DerivedMarker)));
            Assert.Equal(3, Types.InheritanceDepth(typeof(DeeperMarker)));
        }

        [Fact]
        public void ResizeAs_ReencodesTheStreamAtTheGivenSize()
        {
            var png = new MemoryStream();
            using (var bmp = new Bitmap(440, 200)) bmp.Save(png, ImageFormat.Png);
            png.Position = png.Length;                             // already read by the caller

            // The stream's position is at its end, yet the whole image is read; the 440x200 PNG is
            // re-encoded as a 220x100 JPEG.
            var jpeg = png.ResizeAs(ImageFormat.Jpeg, 220, 100);

            using (var result = Image.FromStream(new MemoryStream(jpeg)))
            {
                Assert.Equal(220, result.Width);
                Assert.Equal(100, result.Height);
                Assert.Equal(ImageFormat.Jpeg.Guid, result.RawFormat.Guid);
            }
            // ToByteArray gives the whole content whatever the stream's position.
            Assert.Equal(png.ToArray(), png.ToByteArray());
        }

        [Fact]
        public void SqlParameter_NamesAndNulls()
        {
            // The "@" prefix is added only when the name lacks it.
            Assert.Equal("@ano", SQL.Parameter("ano", 2024).ParameterName);
            Assert.Equal("@ano", SQL.Parameter("@ano", 2024).ParameterName);
            // A null value becomes DBNull.Value.
            Assert.Equal(DBNull.Value, SQL.Parameter("x", null).Value);
            Assert.Null(SQL.EmptyParam);
            Assert.Null(SQL.GetConnectionString(BdItem.Reporting));  // not in this program's config
        }
    }
}

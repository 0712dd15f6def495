// Stand-in for the outside ImageQuantization library's OctreeQuantizer, used by the chart's
// animated GIF export: reduces a picture to an 8-bit palette of at most maxColors colours by an
// octree of the colours' bits (index 255 stays free for the GIF's transparent colour).
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Drawing.Imaging;
using System.Runtime.InteropServices;

namespace ImageQuantization
{
    public class OctreeQuantizer
    {
        private readonly int _maxColors;
        private readonly int _maxColorBits;

        public OctreeQuantizer(int maxColors, int maxColorBits)
        {
            // Counts out of range are clamped here, unlike the library's quantizer, which throws
            // ArgumentOutOfRangeException for more than 255 colours or for bits outside 1 to 8.
            _maxColors = Math.Min(maxColors, 255);
            _maxColorBits = Math.Max(1, Math.Min(maxColorBits, 8));
        }

        private class Node
        {
            public Node[] Children = new Node[8];
            public bool Leaf;
            public long R, G, B, Count;
            public int Index;
        }

        private Node _root;
        private int _leaves;
        private List<Node>[] _reducible;

        public Bitmap Quantize(Image source)
        {
            int w = source.Width, h = source.Height;
            var copy = new Bitmap(w, h, PixelFormat.Format32bppArgb);
            using (var g = Graphics.FromImage(copy)) g.DrawImage(source, 0, 0, w, h);
            var data = copy.LockBits(new Rectangle(0, 0, w, h), ImageLockMode.ReadOnly, PixelFormat.Format32bppArgb);
            var pixels = new int[w * h];
            for (int y = 0; y < h; y++) Marshal.Copy(data.Scan0 + y * data.Stride, pixels, y * w, w);
            copy.UnlockBits(data);
            copy.Dispose();

            _root = new Node();
            _leaves = 0;
            _reducible = new List<Node>[_maxColorBits];
            for (int i = 0; i < _maxColorBits; i++) _reducible[i] = new List<Node>();
            foreach (int p in pixels)
            {
                Add(p);
                while (_leaves > _maxColors) Reduce();
            }

            var palette = new List<Color>();
            Number(_root, palette);
            var result = new Bitmap(w, h, PixelFormat.Format8bppIndexed);
            var pal = result.Palette;
            for (int i = 0; i < pal.Entries.Length; i++) pal.Entries[i] = i < palette.Count ? palette[i] : Color.FromArgb(0, 0, 0, 0);
            result.Palette = pal;
            var target = result.LockBits(new Rectangle(0, 0, w, h), ImageLockMode.WriteOnly, PixelFormat.Format8bppIndexed);
            var row = new byte[w];
            for (int y = 0; y < h; y++)
            {
                // Alpha is never read, so a fully transparent pixel gets the leaf colour of its
                // RGB here, unlike the library's quantizer, which gives such pixels the
                // transparent palette index.
                for (int x = 0; x < w; x++) row[x] = (byte)Find(pixels[y * w + x]);
                Marshal.Copy(row, 0, target.Scan0 + y * target.Stride, w);
            }
            result.UnlockBits(target);
            return result;
        }

        private static int Branch(int argb, int level)
        {
            int shift = 7 - level;
            return (((argb >> (16 + shift)) & 1) << 2) | (((argb >> (8 + shift)) & 1) << 1) | ((argb >> shift) & 1);
        }

        private void Add(int argb)
        {
            Node node = _root;
            for (int level = 0; !node.Leaf; level++)
            {
                if (level == _maxColorBits) { node.Leaf = true; _leaves++; break; }
                int b = Branch(argb, level);
                if (node.Children[b] == null)
                {
                    node.Children[b] = new Node();
                    if (level + 1 < _maxColorBits) _reducible[level + 1].Add(node.Children[b]);
                }
                node = node.Children[b];
            }
            node.R += (argb >> 16) & 255; node.G += (argb >> 8) & 255; node.B += argb & 255; node.Count++;
        }

        // Folds the children of the deepest inner node into it, so it becomes one leaf. A node
        // leaves its level's list only here, so the deepest listed node has only leaves below it.
        private void Reduce()
        {
            int level = _maxColorBits - 1;
            while (level > 0 && _reducible[level].Count == 0) level--;
            List<Node> list = _reducible[level];
            Node node = level == 0 && list.Count == 0 ? _root : list[list.Count - 1];
            if (list.Count > 0) list.RemoveAt(list.Count - 1);
            for (int i = 0; i < 8; i++)
            {
                Node c = node.Children[i];
                if (c == null) continue;
                node.R += c.R; node.G += c.G; node.B += c.B; node.Count += c.Count;
                node.Children[i] = null;
                _leaves--;
            }
            node.Leaf = true;
            _leaves++;
        }

        private static void Number(Node node, List<Color> palette)
        {
            if (node.Leaf)
            {
                node.Index = palette.Count;
                long n = Math.Max(node.Count, 1);
                palette.Add(Color.FromArgb((int)(node.R / n), (int)(node.G / n), (int)(node.B / n)));
                return;
            }
            foreach (Node c in node.Children) if (c != null) Number(c, palette);
        }

        private int Find(int argb)
        {
            Node node = _root;
            // Every pixel was added, so its path runs down to a leaf.
            for (int level = 0; !node.Leaf; level++) node = node.Children[Branch(argb, level)];
            return node.Index;
        }
    }
}

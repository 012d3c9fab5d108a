// A plain stand-in for the few WPF imaging types that a Revit add-in uses for its button images, written for
// this project. Revit itself is a WPF program and hands these to add-ins; Mono has no PresentationCore, so
// the runner answers for that assembly (Program.Run). The decoder reads a PNG's size and nothing more.
using System;
using System.Collections.ObjectModel;
using System.IO;

namespace System.Windows.Media
{
    public class ImageSource { }
}

namespace System.Windows.Media.Imaging
{
    public enum BitmapCreateOptions { PreservePixelFormat }
    public enum BitmapCacheOption { Default }

    public class BitmapFrame : ImageSource
    {
        internal BitmapFrame(int width, int height) { PixelWidth = width; PixelHeight = height; }
        internal readonly int PixelWidth, PixelHeight;
    }

    public abstract class BitmapDecoder
    {
        public virtual ReadOnlyCollection<BitmapFrame> Frames { get; protected set; }
    }

    public class PngBitmapDecoder : BitmapDecoder
    {
        /// <summary>Reads the signature and the IHDR chunk: width and height, big-endian, at bytes 16 and 20.</summary>
        public PngBitmapDecoder(Stream stream, BitmapCreateOptions createOptions, BitmapCacheOption cacheOption)
        {
            var head = new byte[24];
            if (stream.Read(head, 0, 24) < 24 || head[0] != 0x89 || head[1] != (byte)'P' || head[2] != (byte)'N' || head[3] != (byte)'G')
                throw new NotSupportedException("Not a PNG image.");
            Func<int, int> be = i => (head[i] << 24) | (head[i + 1] << 16) | (head[i + 2] << 8) | head[i + 3];
            Frames = new ReadOnlyCollection<BitmapFrame>(new[] { new BitmapFrame(be(16), be(20)) });
        }
    }
}

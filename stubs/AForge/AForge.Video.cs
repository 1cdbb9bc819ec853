// Stand-in for AForge.NET's AForge.Video and AForge.Video.DirectShow: device list, capture device and its frame event, as VelsaTo calls them. There is no DirectShow here, so the list of video input devices is empty and a capture device never starts.
using System;
using System.Collections.Generic;
using System.Collections.ObjectModel;
using System.Drawing;

namespace AForge.Video
{
    public class NewFrameEventArgs : EventArgs
    {
        public Bitmap Frame { get; }
    }

    public delegate void NewFrameEventHandler(object sender, NewFrameEventArgs eventArgs);
}

namespace AForge.Video.DirectShow
{
    public static class FilterCategory
    {
        public static readonly Guid VideoInputDevice = new Guid("860BB310-5D01-11d0-BD3B-00A0C911CE86");
    }

    public class FilterInfo
    {
        public string Name { get; }
        public string MonikerString { get; }
    }

    /// <summary>The devices of a DirectShow category: none, as no DirectShow is here.</summary>
    public class FilterInfoCollection : ReadOnlyCollection<FilterInfo>
    {
        public FilterInfoCollection(Guid category) : base(new List<FilterInfo>()) { }
    }

    public class VideoCapabilities
    {
        public Size FrameSize { get; }
    }

    /// <summary>A capture device by moniker: no DirectShow, so it reports no sizes, and Start leaves it stopped with no frames.</summary>
    public class VideoCaptureDevice
    {
        public VideoCaptureDevice(string deviceMoniker) { Source = deviceMoniker; }
        public string Source { get; }
        public VideoCapabilities[] VideoCapabilities { get; } = new VideoCapabilities[0];
        public VideoCapabilities VideoResolution { get; set; }
        public bool IsRunning => false;
        public event NewFrameEventHandler NewFrame;
        public void Start() { }
        public void SignalToStop() { }
        public void WaitForStop() { }
    }
}

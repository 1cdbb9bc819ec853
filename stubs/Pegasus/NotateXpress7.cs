// Stand-in for Pegasus NotateXpress 7 (PegasusImaging.WinForms.NotateXpress7): rectangle and line annotations drawn with the mouse over the client window, kept in picture pixels.
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Linq;
using System.Windows.Forms;
using PegasusImaging.WinForms.ImagXpress7;

namespace PegasusImaging.WinForms.NotateXpress7
{
    public enum annotationTOOL { ANT_NONE, ANT_SELECT, ANT_LINE, ANT_RECT, TOOL_CLIP }
    public enum annotationATTRIBUTE { ANA_FILLCOLOR }
    public enum AnnBackstyle { TRANSPARENT }
    public enum enumNotateMouseEvents
    {
        EVT_MOUSEDOWN_NOITEM, EVT_MOUSEDOWN_ITEM, EVT_MOUSEUP_NOITEM, EVT_MOUSEUP_ITEM, EVT_CORNERHIT, EVT_OBJECTHIT, EVT_OBJECTMOVED,
        EVT_CORNERMOVED, EVT_CORNERSIZED, EVT_CORNERSIZING, EVT_DELETEITEM, EVT_OBJECTMOVING, EVT_OBJECTSELECTED, EVT_SETITEMCOORDS
    }

    public delegate void AnnotateEventdotNet(int classPtr, int objID, int lType, int lData);
    public delegate void CurrentLayerChangeEventdotNet(int classPtr, int objID, int newLayer);

    public class PICNotateXpress : IDisposable
    {
        class Item
        {
            public int Seq;
            public annotationTOOL Type;
            public Point P1, P2;
            public Rectangle Bounds { get { return Rectangle.FromLTRB(Math.Min(P1.X, P2.X), Math.Min(P1.Y, P2.Y), Math.Max(P1.X, P2.X), Math.Max(P1.Y, P2.Y)); } }
        }

        readonly Dictionary<int, List<Item>> m_layers = new Dictionary<int, List<Item>>();
        int m_lastLayer, m_lastSeq, m_currentLayer;
        Control m_client;
        Item m_drawing;

        public event AnnotateEventdotNet AnnotateEventdotNet;
        public event CurrentLayerChangeEventdotNet CurrentLayerChangedotNet;

        public bool DefaultHighlightFill { get; set; }
        public Color DefaultFillColor { get; set; }
        public annotationTOOL Tool { get; set; }
        public int CurrentLayer { get { return m_currentLayer; } }

        /// <summary>Draws over the window with that handle and takes its mouse input.</summary>
        public void SetClientWindow(int hWnd)
        {
            Detach();
            m_client = Control.FromHandle(new IntPtr(hWnd));
            if (m_client == null) return;
            m_client.MouseDown += Client_MouseDown;
            m_client.MouseMove += Client_MouseMove;
            m_client.MouseUp += Client_MouseUp;
            m_client.Paint += Client_Paint;
        }

        public int CreateLayer()
        {
            m_layers[++m_lastLayer] = new List<Item>();
            SetCurrentLayer(m_lastLayer);
            return m_lastLayer;
        }

        public void SetCurrentLayer(int layer)
        {
            if (!m_layers.ContainsKey(layer)) throw new ArgumentException("no such layer: " + layer);
            if (m_currentLayer == layer) return;
            m_currentLayer = layer;
            if (CurrentLayerChangedotNet != null) CurrentLayerChangedotNet(0, 0, layer);
            Redraw();
        }

        public void ToolbarSetVisible(int layer, bool visible) { }
        public void ToolbarSetTool(int layer, annotationTOOL tool) { Tool = tool; }

        public void PrgDeleteAll(int layer)
        {
            List<Item> items;
            if (m_layers.TryGetValue(layer, out items)) items.Clear();
            Redraw();
        }

        public annotationTOOL PrgGetItemType(int layer, int seq) { return Find(layer, seq).Type; }
        public void PrgGetItemRect(int layer, int seq, ref int left, ref int top, ref int right, ref int bottom)
        {
            Rectangle rc = Find(layer, seq).Bounds;
            left = rc.Left; top = rc.Top; right = rc.Right; bottom = rc.Bottom;
        }
        public int PrgGetItemNumPoints(int layer, int seq) { return Find(layer, seq).Type == annotationTOOL.ANT_LINE ? 2 : 4; }
        public void PrgGetItemPoint(int layer, int seq, int index, ref int x, ref int y)
        {
            Item it = Find(layer, seq);
            Point p = index == 0 ? it.P1 : it.P2;
            x = p.X; y = p.Y;
        }
        public void PrgSetItemBackstyle(int layer, int seq, AnnBackstyle style) { Find(layer, seq); }
        public void PrgSetItemColor(int layer, int seq, annotationATTRIBUTE attribute, Color color) { Find(layer, seq); }
        public void PrgSetItemSizeable(int layer, int seq, bool value) { Find(layer, seq); }
        public void PrgSetItemMoveable(int layer, int seq, bool value) { Find(layer, seq); }
        public void PrgSetItemSelected(int layer, int seq, bool value) { Find(layer, seq); }

        public void Clear()
        {
            m_layers.Clear();
            m_currentLayer = 0;
            Redraw();
        }

        public void Dispose() { Detach(); }

        Item Find(int layer, int seq)
        {
            List<Item> items;
            Item it = m_layers.TryGetValue(layer, out items) ? items.FirstOrDefault(i => i.Seq == seq) : null;
            if (it == null) throw new ArgumentException("no annotation " + seq + " on layer " + layer);
            return it;
        }

        Point ToPicture(Point p) { var view = m_client as PICImagXpress; return view == null ? p : view.ClientToImage(p); }
        PointF ToClient(Point p) { var view = m_client as PICImagXpress; return view == null ? p : view.ImageToClient(p); }

        void Raise(enumNotateMouseEvents type, int data) { if (AnnotateEventdotNet != null) AnnotateEventdotNet(0, 0, (int)type, data); }

        Item HitItem(Point picture)
        {
            List<Item> items;
            return m_layers.TryGetValue(m_currentLayer, out items) ? items.LastOrDefault(i => Rectangle.Inflate(i.Bounds, 3, 3).Contains(picture)) : null;
        }

        void Client_MouseDown(object sender, MouseEventArgs e)
        {
            if (e.Button != MouseButtons.Left || !m_layers.ContainsKey(m_currentLayer)) return;
            Point p = ToPicture(e.Location);
            bool draws = Tool == annotationTOOL.ANT_RECT || Tool == annotationTOOL.ANT_LINE || Tool == annotationTOOL.TOOL_CLIP;
            Item hit = draws ? null : HitItem(p);
            if (draws) m_drawing = new Item { Type = Tool == annotationTOOL.ANT_LINE ? annotationTOOL.ANT_LINE : annotationTOOL.ANT_RECT, P1 = p, P2 = p };
            if (hit != null) Raise(enumNotateMouseEvents.EVT_MOUSEDOWN_ITEM, hit.Seq);
            else Raise(enumNotateMouseEvents.EVT_MOUSEDOWN_NOITEM, 0);
        }

        void Client_MouseMove(object sender, MouseEventArgs e)
        {
            if (m_drawing == null) return;
            m_drawing.P2 = ToPicture(e.Location);
            Redraw();
        }

        void Client_MouseUp(object sender, MouseEventArgs e)
        {
            if (e.Button != MouseButtons.Left || !m_layers.ContainsKey(m_currentLayer)) return;
            Item it = m_drawing;
            m_drawing = null;
            if (it != null)
            {
                it.P2 = ToPicture(e.Location);
                if (it.P1 != it.P2)
                {
                    it.Seq = ++m_lastSeq;
                    m_layers[m_currentLayer].Add(it);
                }
                else it = null;
            }
            else it = HitItem(ToPicture(e.Location));
            Redraw();
            if (it != null) Raise(enumNotateMouseEvents.EVT_MOUSEUP_ITEM, it.Seq);
            else Raise(enumNotateMouseEvents.EVT_MOUSEUP_NOITEM, 0);
        }

        void Client_Paint(object sender, PaintEventArgs e)
        {
            List<Item> items;
            if (!m_layers.TryGetValue(m_currentLayer, out items)) return;
            foreach (Item it in m_drawing == null ? items : items.Concat(new[] { m_drawing }))
            {
                PointF a = ToClient(it.P1), b = ToClient(it.P2);
                if (it.Type == annotationTOOL.ANT_LINE) e.Graphics.DrawLine(Pens.Red, a, b);
                else e.Graphics.DrawRectangle(Pens.Red, Math.Min(a.X, b.X), Math.Min(a.Y, b.Y), Math.Abs(a.X - b.X), Math.Abs(a.Y - b.Y));
            }
        }

        void Redraw() { if (m_client != null) m_client.Invalidate(); }

        void Detach()
        {
            if (m_client == null) return;
            m_client.MouseDown -= Client_MouseDown;
            m_client.MouseMove -= Client_MouseMove;
            m_client.MouseUp -= Client_MouseUp;
            m_client.Paint -= Client_Paint;
            m_client = null;
        }
    }
}

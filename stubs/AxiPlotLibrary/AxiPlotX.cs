// Stand-in for the AxiPlotX ActiveX plot control (its .NET wrapper in AxiPlotLibrary), which can't
// be had here. A plain Windows Forms control with the members QUAREZO calls: it keeps each
// channel's points and draws them as lines against the axes' Min and Span, or fits an axis the
// code leaves unset to the points.
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.Linq;
using System.Windows.Forms;

namespace AxiPlotLibrary
{
	public class AxiPlotX : Control, ISupportInitialize
	{
		private static readonly Color[] DefaultColors = { Color.Red, Color.Blue, Color.Green, Color.Magenta };
		private readonly List<PlotChannel> channels = new List<PlotChannel>();
		private readonly List<iPlotLibrary.iPlotDataCursorX> cursors = new List<iPlotLibrary.iPlotDataCursorX>();
		private readonly PlotAxis xAxis = new PlotAxis(), yAxis = new PlotAxis();

		public AxiPlotX()
		{
			BackColor = Color.White;
			DoubleBuffered = true;
		}

		/// <summary>The designer's saved control state; nothing here reads it.</summary>
		public AxHost.State OcxState { get; set; }

		public void BeginInit() { }

		public void EndInit() { }

		public PlotChannel Channel(int index)
		{
			while (channels.Count <= index)
				channels.Add(new PlotChannel(this, DefaultColors[channels.Count % DefaultColors.Length]));
			return channels[index];
		}

		public PlotAxis XAxis(int index) { return xAxis; }

		public PlotAxis YAxis(int index) { return yAxis; }

		public int AddDataCursor()
		{
			cursors.Add(new iPlotLibrary.iPlotDataCursorXClass());
			return cursors.Count - 1;
		}

		public iPlotLibrary.iPlotDataCursorX DataCursor(int index) { return cursors[index]; }

		protected override void OnPaint(PaintEventArgs e)
		{
			base.OnPaint(e);
			var frame = new Rectangle(50, 10, Math.Max(1, Width - 60), Math.Max(1, Height - 40));
			e.Graphics.DrawRectangle(Pens.Black, frame);
			xAxis.Fit(channels.SelectMany(c => c.Points).Select(p => (double)p.X));
			yAxis.Fit(channels.SelectMany(c => c.Points).Select(p => (double)p.Y));
			e.Graphics.DrawString(xAxis.Min.ToString("G4") + "  " + xAxis.Title + "  " + (xAxis.Min + xAxis.Span).ToString("G4"),
				Font, Brushes.Black, frame.Left, frame.Bottom + 4);
			e.Graphics.DrawString((yAxis.Min + yAxis.Span).ToString("G4") + "\n" + yAxis.Title + "\n" + yAxis.Min.ToString("G4"),
				Font, Brushes.Black, 2, frame.Top);
			e.Graphics.SetClip(frame);
			foreach (var channel in channels)
			{
				var line = new List<PointF>();
				foreach (var p in channel.Points)
				{
					double fx = xAxis.Fraction(p.X), fy = yAxis.Fraction(p.Y);
					if (!double.IsNaN(fx) && !double.IsNaN(fy))
						line.Add(new PointF((float)(frame.Left + fx * frame.Width), (float)(frame.Bottom - fy * frame.Height)));
				}
				if (line.Count > 1)
					using (var pen = new Pen(channel.DrawColor))
						e.Graphics.DrawLines(pen, line.ToArray());
			}
		}
	}

	public class PlotChannel
	{
		private readonly Control owner;
		internal readonly List<PointF> Points = new List<PointF>();
		internal Color DrawColor;

		internal PlotChannel(Control owner, Color color)
		{
			this.owner = owner;
			DrawColor = color;
		}

		/// <summary>An OLE colour, 0x00BBGGRR.</summary>
		public int Color
		{
			get { return ColorTranslator.ToOle(DrawColor); }
			set { DrawColor = ColorTranslator.FromOle(value); owner.Invalidate(); }
		}

		public void Clear() { Points.Clear(); owner.Invalidate(); }

		public int AddXY(double x, double y)
		{
			Points.Add(new PointF((float)x, (float)y));
			owner.Invalidate();
			return Points.Count - 1;
		}
	}

	public class PlotAxis
	{
		private double min, span = 1;
		private bool set;
		public double Min { get { return min; } set { min = value; this.set = true; } }
		public double Span { get { return span; } set { span = value; this.set = true; } }
		/// <summary>0 linear, 1 logarithmic.</summary>
		public int ScaleType { get; set; }
		public iPlotLibrary.TxiPlotAxisMode Mode { get; set; }
		public string Title { get; set; } = "";

		/// <summary>An axis whose Min and Span the code never set spans the values given.</summary>
		internal void Fit(IEnumerable<double> values)
		{
			if (set || !values.Any()) return;
			min = values.Min();
			span = values.Max() > min ? values.Max() - min : 1;
		}

		/// <summary>Where v lies between Min and Min + Span, 0 to 1; NaN where it can't be drawn.</summary>
		internal double Fraction(double v)
		{
			if (ScaleType == 1)
			{
				if (v <= 0 || Min <= 0 || Min + Span <= Min) return double.NaN;
				return Math.Log(v / Min) / Math.Log((Min + Span) / Min);
			}
			return Span == 0 ? double.NaN : (v - Min) / Span;
		}
	}
}

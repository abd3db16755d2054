/*
 * Turns a wall bracing solution into a picture of one braced wall line inside a Windows Forms user
 * control. The control collects openings and bracing panels from the solution as wall segments and
 * sorts them by start distance. It then fills every gap with an unbraced or continuously sheathed
 * segment and tags each segment with the brush it is drawn in. The nested renderer scales the
 * millimetre positions to pixels and paints the wall, a legend, a measure line, tick marks and
 * length labels into an off-screen bitmap, which the control copies to the screen. Setting the
 * solution or resizing only invalidates the control; all drawing happens during paint.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.Drawing.Drawing2D;
using System.Windows.Forms;
using bribeLio.DesignCalculator.WallBracing.Interface.BusinessEntities;
using bribeLio.DesignCalculator.WallBracing.Properties;
using Microsoft.Practices.ObjectBuilder;
using Microsoft.Practices.CompositeUI.SmartParts;


namespace bribeLio.DesignCalculator.WallBracing.Views.UserControls.WallLineView
{
	/// <summary>
	/// Composite UI smart part that owns the off-screen bitmap, rebuilds the segment list on every
	/// paint and hands it to its renderer. It needs a presenter before it paints, because every
	/// length is formatted through that presenter.
	/// </summary>
	[SmartPart]
	public class WallLinePanel : UserControl, IWallLinePanel
	{
		/// <summary>
		/// Off-screen bitmap the renderer draws into. It and controlGraphics are created together
		/// on the first paint, at the control size of that moment, and are then reused.
		/// </summary>
		protected Image controlImage;
		protected Graphics controlGraphics;
		protected delegate void paintControlDelegate( Graphics graphics );
		/// <summary>
		/// Renderer kept for the control's lifetime, so its pens are created once with it.
		/// </summary>
		protected WallPanelRenderer renderer;
		protected WallBracingSolution solution;
		/// <summary>
		/// Set once SizeChanged is hooked, so a second load does not add the handler again.
		/// </summary>
		protected bool setEventHanderls;
		private WallLinePanelPresenter _presenter;
		private IContainer components;

		public WallLinePanel()
		{
			InitializeComponent();

			renderer = new WallPanelRenderer( );
			
		}

		/// <summary>
		/// ObjectBuilder builds a new presenter for this view and injects it here. The setter links
		/// the presenter back to this view, so later calls such as OnViewReady and the length
		/// conversions go through a presenter that knows its view.
		/// </summary>
		[CreateNew()]
		[DesignerSerializationVisibility( DesignerSerializationVisibility.Hidden )]
		public WallLinePanelPresenter Presenter
		{
			set
			{
				_presenter	= value;
				_presenter.View	= this;
			}
		}

		#region Properties, Enums, Fields...

		public WallBracingSolution Solution
		{
			get
			{
				return solution;
			}
			set
			{
				solution = value;
				Render( );
			}
		}
		#endregion

		#region Rendering (Public)
		/// <summary>
		/// Hides the control when there is no solution. Otherwise it makes the control visible and
		/// invalidates it, so OnPaint redraws from the current solution; nothing is drawn here
		/// directly.
		/// </summary>
		public void Render( )
		{
			if ( Solution == null )
			{
				Visible = false;
				return;
			}
			Visible = true;
			Invalidate( );
		}
		#endregion

		#region Overrides & Events

		protected override void OnLoad(EventArgs e)
		{

			// The presenter is told the view is ready before the resize handler is hooked.
			if ( _presenter != null )
			{
				_presenter.OnViewReady();
			}

			if ( !setEventHanderls )
			{
				setEvent ();
			}
		}

		protected void setEvent()
		{

			this.SizeChanged += new EventHandler ( newSize );
			setEventHanderls = true;

		}
		/// <summary>
		/// Repeats the null check of Render because a paint can arrive after the solution is
		/// cleared; without it getSegments would read a null solution.
		/// </summary>
		protected override void OnPaint( PaintEventArgs e )
		{

			if ( Solution == null )
			{
				Visible = false;
				return;
			}
			Visible = true;

			paintControl( e.Graphics );
		}

		/// <summary>
		/// Each resize asks for a full repaint through Render.
		/// </summary>
		protected void newSize( object sender, System.EventArgs e )
		{
			Render();
		}

		/// <summary>
		/// When called from another thread, Invoke moves the paint onto the thread that created the
		/// control, as Windows Forms requires for control access.
		/// </summary>
		protected void paintControl( Graphics graphics )
		{
			if( InvokeRequired )
			{
				paintControlDelegate paintDelegate = new paintControlDelegate( invokePaintControl );
				object[] args = new object[1] {graphics};
				this.Invoke( paintDelegate, args );
			}
			else
			{
				invokePaintControl( graphics );
			}
		}

		protected void invokePaintControl( Graphics graphics )
		{
			// The bitmap is made at the first paint and again whenever the control's size has
			// changed since, so it always covers the control.
			if( controlGraphics == null || controlImage.Size != Size )
			{
				initBackground();
			}

			// Segments are rebuilt from the solution on every paint, so changes to the solution
			// appear on the next invalidate.
			List<WallSegment> segments = getSegments();

			renderer.Render( controlGraphics, Width, Height, segments, solution );
			// The renderer paints the whole bitmap first, then the bitmap is copied to the screen
			// at the top left in one call.
			graphics.DrawImage( controlImage, 0, 0 );
		}

		/// <summary>
		/// Orders segments by start distance and, for equal starts, by Length. Length is the
		/// formatted text, so ties are broken by string order, not size: "10'" sorts before "2'".
		/// </summary>
		protected class segmentComparer : IComparer<WallSegment>
		{
			public int Compare(WallSegment x, WallSegment y)
			{
				int rValue = x.DistanceX.CompareTo(y.DistanceX);
				if( rValue == 0 )
				{
					rValue = x.Length.CompareTo(y.Length);
				}
				return rValue;
			}
		}

		/// <summary>
		/// Gaps can only be found once openings and panels are sorted, so getUnbraced must run
		/// last. It inserts the gap segments in place, which keeps the list in wall order.
		/// </summary>
		protected List<WallSegment> getSegments()
		{
			List<WallSegment> segments	= new List<WallSegment>();

			getOpenings( segments );
			getPanels( segments );
			segments.Sort( new segmentComparer() );
			getUnbraced( segments );

			return segments;
		}

		/// <summary>
		/// Width and height are forced to at least 1 because a Bitmap cannot be created with a zero
		/// size. This sets the control's own size, not just the bitmap's.
		/// </summary>
		protected Graphics initBackground()
		{
			if ( Width < 1)
				Width = 1;
			if ( Height < 1)
				Height =1;

			controlImage		= new Bitmap( Width, Height );
			controlGraphics		= Graphics.FromImage( controlImage );
			controlGraphics.SmoothingMode = SmoothingMode.AntiAlias;
			return controlGraphics;
		}

		/// <summary>
		/// Walks a snapshot of the sorted list and inserts a gap segment before the first segment,
		/// between any two segments at least 1.58 mm apart, and after the last one. index tracks
		/// the current segment's position in the live list and counts every insertion ahead of it.
		/// Example: for segments 0–1000 and 1500–2000 mm there is no leading gap, index is 1 after
		/// the first, a 500 mm gap spanning 1000–1500 is inserted at 1, and index ends at 3.
		/// </summary>
		protected void getUnbraced( List<WallSegment> segments )
		{

			WallSegment tempSegment	= null;
			int index = 0;
			// Gaps are drawn in solid khaki unless the wall line is continuously sheathed. In that
			// case a dark blue diagonal hatch and the sheathing method's text are used instead.
			Brush brush	= new SolidBrush(Color.FromArgb(189, 183, 107));

			// A copy is iterated because the loop inserts into segments, which would invalidate an
			// enumerator over the list itself.
			WallSegment[] sortedArray = segments.ToArray();

			string gapLabel = "";
			if ( solution.BracedWallLine.IsContinuouslySheathed )
			{
				brush = new HatchBrush( HatchStyle.ForwardDiagonal , Color.DarkBlue , Color.DarkKhaki );
				BracingMethod  method = new BracingMethod(BracingMethodKey.Method3)
				{
					IsContinuouslySheathed = true
				}; 
				gapLabel = method.Value;
			}
			else
			{
				gapLabel = "Unbraced";
			}

			foreach ( WallSegment segment in sortedArray )
			{
				if( tempSegment == null )	// if is the first segment
				{
					if( segment.DistanceX != 0 )
					{
						// Wall starts unbraced and no bracing is at 0
						double pixelLength	= segment.DistanceX;
						string length = _presenter.ConvertMillimetersToFractionalFeet(pixelLength);
						WallSegment newSegment	= new WallSegment( gapLabel, length, 0, pixelLength );
						newSegment.Tag	= brush;
						segments.Insert( index++,newSegment );
					}
				}
				else if( segment.DistanceX-tempSegment.EndX >= 1.58 ) // Allow for rounding errors
				{
					
					// Wall has spacing between two methods
					double pixelLength	= (segment.DistanceX-tempSegment.EndX);
					string length = _presenter.ConvertMillimetersToFractionalFeet(pixelLength);
					WallSegment newSegment	= new WallSegment( gapLabel, length, tempSegment.EndX, (pixelLength+tempSegment.EndX) );
					newSegment.Tag	= brush;
					segments.Insert( index++,newSegment );
				}

				tempSegment	= segment;
				index++;
			}

			// Wall's last method doesn't stretch to the edge of the wall line
			if( segments.Count > 0 && Math.Round(segments[segments.Count-1].EndX, 1) != Math.Round(solution.BracedWallLine.Length, 1) )
			{
				// The tail gap runs from the last segment's end to the wall length. Both ends are
				// compared rounded to 0.1 mm, so float noise does not add a sliver. With no
				// openings or panels the list stays empty and no gap is added at all.
				double pixelLength		= (solution.BracedWallLine.Length - segments[segments.Count-1].EndX);
				string length = _presenter.ConvertMillimetersToFractionalFeet(pixelLength);
				if ( tempSegment != null )
				{
					WallSegment newSegment	= new WallSegment( gapLabel, length, segments[segments.Count-1].EndX, (pixelLength+tempSegment.EndX) );
					newSegment.Tag	= brush;
					segments.Add( newSegment );
				}
			}
		}

		/// <summary>
		/// Adds one segment per bracing of positive length, labelled with the bracing's own text in
		/// decimal feet. Bracings of zero or negative length are left out, so their span later
		/// becomes a gap.
		/// </summary>
		protected void getPanels( List<WallSegment> segments )
		{
			TextureBrush methodBrush		= new TextureBrush( Resources.MethodPattern );
			TextureBrush alternateBrush		= new TextureBrush ( Resources.AlternatePattern );

			foreach( Bracing bracing in solution.BracedWallLine.Bracings )
			{
				string length = _presenter.ConvertMillimetersToFractionalFeet(bracing.Length);
				if( bracing.Length > 0 )
				{
					WallSegment newSegment = new WallSegment( bracing.ToString(_presenter.ConvertMillimetersToDecimalFeet), length,
						bracing.Distance, (bracing.Distance + bracing.Length));
					// Labels containing Method or Sheathing get the method texture, and every
					// other bracing gets the alternate texture. The renderer's legend uses the
					// same text tests.
					if ( isMethod (newSegment) )
					{
						newSegment.Tag = methodBrush;
					}
					else
					{
						newSegment.Tag = alternateBrush;
					}
					segments.Add( newSegment );
				}
			}
		}

		protected bool isMethod ( WallSegment segment )
		{
			if ( segment.Type.Contains ("Method") 
				|| segment.Type.Contains ("Sheathing"))		
				return true;
			return false;
		}

		/// <summary>
		/// Openings are added even at zero length and tagged black. The renderer later draws them
		/// as thin marks instead of wall segments.
		/// </summary>
		protected void getOpenings( List<WallSegment> segments )
		{
			Brush openingBrush		= new SolidBrush( Color.White );
			Brush zeroLengthBrush	= new SolidBrush( Color.Black );

			foreach( WallOpening opening in solution.BracedWallLine.Openings )
			{
				string length = _presenter.ConvertMillimetersToFractionalFeet(opening.Length);
				WallSegment newSegment = new WallSegment( "Wall Opening", length,
					opening.Distance, (opening.Distance + opening.Length));
				if ( opening.Length == 0 )
				{
					newSegment.Tag = zeroLengthBrush;
				}
				else
				{
					newSegment.Tag = openingBrush;
				}
				segments.Add( newSegment );
			}
		}

		#endregion

		#region Dispose / InitializeComponent

		/// <summary>
		/// Disposes the presenter along with the designer components when the control is disposed.
		/// </summary>
		protected override void Dispose(bool disposing)
		{
			if (disposing)
			{

				if( _presenter != null )
				{
					_presenter.Dispose();
				}

				if(components != null)
				{
					components.Dispose();
				}
			}
			base.Dispose(disposing);
		}

		#region Component Designer generated code
		/// <summary> 
		/// Required method for Designer support - do not modify 
		/// the contents of this method with the code editor.
		/// </summary>
		private void InitializeComponent()
		{ 
			this.SuspendLayout ( );
			this.AutoScaleDimensions = new System.Drawing.SizeF ( 6F , 13F );
			this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
			this.Name = "WallLinePanel";
			this.Size = new System.Drawing.Size ( 774 , 172 );
			this.ResumeLayout ( false );

		}
		#endregion
		#endregion

		#region WallPanelRenderer
		/// <summary>
		/// Holds no state apart from its two pens. Each Render call lays out three horizontal bands
		/// in the given size and converts segment lengths from millimetres to pixels that add up
		/// exactly to the wall width. It then draws everything in a fixed order.
		/// </summary>
		protected class WallPanelRenderer
		{
			#region Constants
			protected const string FONT_FAMILY = "Microsoft Sans Serif";
			protected const int BUFFER = 2;

			/// <summary>
			/// Height in pixels of the drawn wall, also used as the width of a legend swatch.
			/// </summary>
			protected const int WALL_HEIGHT = 22;
			/// <summary>
			/// The top band takes 28% and the middle band 32% of the height left after the 2 pixel
			/// margins; the bottom band gets the rest.
			/// </summary>
			protected const double TOP_AREA_HEIGHT_SCALE = 0.28;
			protected const double MIDDLE_AREA_HEIGHT_SCALE = 0.32;
			#endregion

			#region Render
			/// <summary>
			/// Returns the same graphics. With no segments or no solution it only clears the
			/// bitmap to white, so no earlier drawing stays.
			/// </summary>
			public Graphics Render( Graphics graphics, int width, int height, List<WallSegment> segments, WallBracingSolution solution )
			{
				if ( segments == null || segments.Count == 0 || solution == null )
				{
					graphics.Clear( Color.White );
					return graphics;
				}

				//start with unneccessary variable declarations to help with understanding
				width--;
				// Width and height are cut by one so the border drawn around the full area stays
				// inside the bitmap.
				height--;
				int wallWidth	= width-23;

				//start drawing top down
				//the complete drawing area
				Point drawingPoint		= new Point( 0 , 0 );
				Size drawingSize		= new Size ( width, height );
				Rectangle drawingArea	= new Rectangle( drawingPoint, drawingSize );

				// For the default 774×172 control this gives width 773, height 171, wallWidth 750
				// and areaWidth 769. It also gives topHeight round(167×0.28)=47, middleHeight
				// round(167×0.32)=53 and bottomHeight 171−4−47−53−2=65.
				int areaWidth	= (width - 4);
				int topHeight	= Convert.ToInt32( Math.Round( ( ( height - 4 ) * TOP_AREA_HEIGHT_SCALE ) ) );
				int middleHeight= Convert.ToInt32( Math.Round( ( ( height - 4 ) * MIDDLE_AREA_HEIGHT_SCALE ) ) );
				int bottomHeight= height-4-topHeight-middleHeight-2;

				//The top 1/3 for the methods and openings
				Rectangle topDrawingArea    = new Rectangle( ( drawingPoint.X + 2 ),
					( drawingPoint.Y + 2 ),
					areaWidth,
					topHeight );
				//the middle 1/3 for the wall
				Rectangle middleDrawingArea = new Rectangle( ( drawingPoint.X + 2 ) , 
					( drawingPoint.Y + 2 + topHeight + 1 ), areaWidth, middleHeight );

				//the bottom 1/3 for the mesasure points
				Rectangle bottomDrawingArea = new Rectangle( middleDrawingArea.X , 
					middleDrawingArea.Y + middleDrawingArea.Height + 1, areaWidth, bottomHeight );

				// With the default size the wall rectangle starts at (11,65), and the first tick
				// point is (11, 104+65/3) = (11,125).
				Point wallStart					= getStartPoint( middleDrawingArea, WALL_HEIGHT, wallWidth );
				Rectangle wallDrawingArea		= new Rectangle( wallStart, new Size( wallWidth, WALL_HEIGHT ));
				Point firstMeasurePoint			= new Point( wallDrawingArea.X , ( bottomDrawingArea.Y + ( bottomDrawingArea.Height / 3 ) ));

				//get the millimeters per pixel to use the whole work area
				int mmPerPixel					= Convert.ToInt32(Math.Ceiling(solution.BracedWallLine.Length / wallWidth));

				// Millimetres per pixel are rounded up so the wall line fits in wallWidth: a 12192
				// mm wall over 750 pixels gives 16.256, so 17. Pixel widths are computed twice.
				// The first pass includes zero-length openings so their marks land at the right x;
				// the second pass, without them, is used for drawing.
				List<int> pixels				= getPixelsPerSegment(mmPerPixel, segments, wallWidth );
				List<Rectangle> zeroLengthOpenings 
					= getZeroLengthOpenings ( segments, pixels, firstMeasurePoint, WALL_HEIGHT );
				//then remove the empty(zero length) wall segments from out list of segments
				segments					= removeZeroLengthOpenings(segments);
				//and re-calculate the pixel list
				pixels						= getPixelsPerSegment ( mmPerPixel, segments, wallWidth );

				// Draw order matters. The background comes first, then the segment fills, then the
				// wall outline over them, the legend, the measure line and ticks, and finally the
				// zero-length marks so nothing covers them.
				drawWorkArea( graphics , drawingArea );
				//draw the wall segments
				drawSegments( graphics, wallDrawingArea, pixels, segments );
				//draw the actual wall as a border that outlines the wall segments
				drawWall( graphics, blackPen, wallDrawingArea );
				//draw the legend in the top area
				drawLegend( graphics, blackPen, topDrawingArea, segments );
				//draw the measure line
				drawMeasureLine( graphics, blackPen, wallDrawingArea.Location.X, bottomDrawingArea, wallWidth );
				//draw the measure points

				drawMeasurePoints( graphics, blackPen, silverPen, firstMeasurePoint, segments, pixels );

				//draw little vertical lines to represent zero header height openings
				drawZeroLengthOpenings ( graphics, blackPen, zeroLengthOpenings );

				return graphics;

			}

			#endregion

			#region segments computing
			/// <summary>
			/// Each zero-length opening is a one-pixel-wide outline, so it shows as a thin vertical
			/// mark.
			/// </summary>
			private void drawZeroLengthOpenings ( Graphics graphics, Pen openingPen, List<Rectangle> zeroLengthOpenings )
			{
				foreach ( Rectangle rectangle in zeroLengthOpenings )
				{
					graphics.DrawRectangle ( openingPen, rectangle );
				}
			}

			/// <summary>
			/// Walks the segments with a running x that starts at the first tick and adds each
			/// segment's pixel width, so a zero-length opening lands where its neighbours meet.
			/// Each mark starts 48 pixels above the measure point and is height pixels tall. pixels
			/// must match segments in order and count.
			/// </summary>
			private List<Rectangle> getZeroLengthOpenings ( List<WallSegment> segments, List<int> pixels,
				Point startingPoint, int height )
			{
				int measurePointX = startingPoint.X;
				int index = 0;
				List<Rectangle> zeroLengthOpenings = new List<Rectangle> ();
				foreach ( WallSegment segment in segments )
				{
					if ( segmentIsZeroLength ( segment ) )
					{
						zeroLengthOpenings.Add ( new Rectangle (
							measurePointX, startingPoint.Y - 48, 1, height ) );
					}
					measurePointX += pixels[index++];
				}
				return zeroLengthOpenings;
			}

			/// <summary>
			/// Goes by the formatted length text, not the numeric ends. A segment counts as zero
			/// length exactly when the presenter formats it as 0".
			/// </summary>
			private bool segmentIsZeroLength ( WallSegment segment )
			{
				return ( ( segment.Length ).Equals ( "0\"" ) );
			}

			/// <summary>
			/// Returns a new list and leaves the caller's list unchanged.
			/// </summary>
			private List<WallSegment> removeZeroLengthOpenings ( List<WallSegment> segments )
			{
				List<WallSegment> segmentsNotEmpty = new List<WallSegment> ();
				foreach ( WallSegment segment in segments )
				{
					if ( !segmentIsZeroLength ( segment ) )
					{
						segmentsNotEmpty.Add ( segment );
					}
				}
				return segmentsNotEmpty;
			}

			protected void drawWall( Graphics graphics, Pen pen, Rectangle wallRectangle  )
			{
				graphics.DrawRectangle( pen, wallRectangle );
			}

			/// <summary>
			/// The line sits 10 pixels above the tick points, through the middle of each tick's
			/// slash, which spans 14 to 6 pixels above the point.
			/// </summary>
			protected void drawMeasureLine( Graphics graphics, Pen pen, int startingPointX, Rectangle drawingArea, int wallWidth )
			{
				graphics.DrawLine ( pen, startingPointX, (drawingArea.Y+(drawingArea.Height/3)-10),
					(startingPointX + wallWidth), (drawingArea.Y+(drawingArea.Height/3)-10) );
			}

			/// <summary>
			/// Draws the first tick, then for each segment advances by its pixel width, draws the
			/// next tick and labels the span between the two. pixels and segments must match index
			/// for index. A label wider than its span is moved down by one text height plus 2
			/// pixels.
			/// </summary>
			protected void drawMeasurePoints( Graphics graphics, Pen standardLinePen, 
				Pen dimensionLinePen, Point startingMeasurePoint, List<WallSegment> segments, List<int> pixels)
			{
				Font lengthFont						= new Font ( FONT_FAMILY, 8.25F);
				Point nextMeasurePoint						= startingMeasurePoint;
				int index							= 0;
				bool offsetText;
				drawMeasurePoint ( graphics, startingMeasurePoint, standardLinePen, dimensionLinePen );

				foreach ( int pixelLength in pixels)
				{
					if ( ! segmentIsZeroLength(segments [index]))
					{
						int textSpaceNeeded = getTextSpaceNeeded(graphics, lengthFont, segments[index]);
						int textSpaceAvailable = pixelLength;
						offsetText = getNewOffset( textSpaceNeeded, textSpaceAvailable);

						Point lastMeasurePoint = nextMeasurePoint;
						nextMeasurePoint = drawNextMeasurePoint ( graphics, standardLinePen, dimensionLinePen,
							pixelLength, nextMeasurePoint );

						drawLengthString ( graphics, lengthFont, pixelLength, lastMeasurePoint, nextMeasurePoint,
							segments[index], offsetText);
					}
					index ++;
				}
			}

			private int getTextSpaceNeeded ( Graphics graphics, Font lengthFont, 
				WallSegment segment )
			{
				return Convert.ToInt32( graphics.MeasureString( segment.Length, lengthFont ).Width );
			}

			/// <summary>
			/// True when the label needs more pixels than the span provides.
			/// </summary>
			private bool getNewOffset( int textSpaceNeeded, int textSpaceAvailable)
			{
				if ( textSpaceNeeded > textSpaceAvailable )
					return true;
				return false;
			}

			/// <summary>
			/// Centres the label on the span and clamps it to the span's start. It then moves the
			/// label left one pixel at a time until it ends before the next tick or reaches the
			/// start. Example: a 100 pixel span from x 17 with a 40 pixel label starts at
			/// 17+50−20=47; 117−47=70 is not below 40, so it stays. The label's top sits its height
			/// minus 12 above the tick point.
			/// </summary>
			protected void drawLengthString( Graphics graphics, 
				Font lengthFont, 
				int pixelLength,
				Point lastMeasurePoint,
				Point nextMeasurePoint,
				WallSegment segment,
				bool offsetText)
			{
				SizeF size	= graphics.MeasureString( segment.Length, lengthFont );

				int width		= lastMeasurePoint.X + ( pixelLength / 2 ) - 
					( Convert.ToInt32( size.Width / 2 ) );
				if ( width < lastMeasurePoint.X )
					width = lastMeasurePoint.X;

				// Stops at the span start, so a label wider than its span spills into the next
				// span rather than the previous one.
				while (nextMeasurePoint.X - width < size.Width  && width != lastMeasurePoint.X)
					width--;

				int height		= lastMeasurePoint.Y - Convert.ToInt32(size.Height) + 12;
				if (offsetText)
					height += Convert.ToInt32(size.Height)+2;

				graphics.DrawString( segment.Length , lengthFont , 
					new SolidBrush( Color.Black ),
					width , height  );
			}

			/// <summary>
			/// Point is a struct, so moving X changes only this local copy; the moved point is
			/// returned as the start of the next span.
			/// </summary>
			protected Point drawNextMeasurePoint( Graphics graphics, 
				Pen standardLinePen, 
				Pen dimensionLinePen,
				int pixelLength, 
				Point nextMeasurePoint)
			{
				nextMeasurePoint.X		+= pixelLength;
				drawMeasurePoint( graphics, nextMeasurePoint, standardLinePen, dimensionLinePen );
				return nextMeasurePoint;
			}

			/// <summary>
			/// Segments are laid end to end from the wall's left edge, each as wide as its pixels
			/// entry. Positions therefore come from the running sum, not from the segment's
			/// millimetre start. Each segment is filled and outlined with its own brush.
			/// </summary>
			protected void drawSegments( Graphics graphics, Rectangle wallRectangle, List<int> pixels, List<WallSegment> segments )
			{
				int tempPixelLength			= wallRectangle.X;    //the starting point for each segment relative to the previous segment
				foreach( WallSegment segment in segments )	  //for every segment drawn
				{
					if ( !segmentIsZeroLength (segment) )
					{
						// The segment's position in the list picks its pixel width. The running x
						// below still advances for zero-length segments.
						int index = segments.IndexOf ( segment );
						Brush brush				= (Brush)segment.Tag;
						Rectangle rectangle		= new Rectangle( tempPixelLength, wallRectangle.Y, pixels[index], wallRectangle.Height  );
						graphics.FillRectangle( brush, rectangle );
						graphics.DrawRectangle(new Pen(brush, 1f), rectangle);
					}
					//the next segment starts at the same position as the previous segment begins + the pixelLength of the previous segment
					tempPixelLength			+= pixels[segments.IndexOf ( segment )];
				}
			}

			/// <summary>
			/// Each segment's millimetre span is divided by mmPerPixel and rounded up, and the
			/// total is then corrected to exactly wallWidth. Example: spans of 4000, 4000 and 4192
			/// mm at 17 mm per pixel give 236, 236 and 247, a total of 719. The 31 missing pixels
			/// are added round robin, giving 247, 246 and 257, a total of 750.
			/// </summary>
			protected List<int> getPixelsPerSegment( int mmPerPixel, List<WallSegment> segments, int wallWidth )
			{
				List<int> pixels		= new List<int>();

				int effectivePixels				= 0;
				foreach( WallSegment segment in segments )
				{
					//Ceilin the pixels to make sure everything can fit
					int pixel			= Convert.ToInt32( Math.Ceiling( ( segment.EndX - segment.DistanceX ) / mmPerPixel ) );
					pixels.Add( pixel );
					effectivePixels		+= pixel;
				}

				int extraPixels			= wallWidth - effectivePixels;
				if( extraPixels > 0 )
				{
					pixels	= addMissingPixels( extraPixels, pixels );
				}
				else if( extraPixels < 0 )
				{
					pixels	= removeExtraPixels( extraPixels, pixels );
				}
				return pixels;
			}
			/// <summary>
			/// Takes one pixel from each entry in turn, skipping entries already at zero, until the
			/// excess is gone. It works on a copy and returns that copy.
			/// </summary>
			private List<int> removeExtraPixels(int extraPixels, List<int> pixels)
			{
				int index					= 0;
				if( extraPixels < 0 )
					extraPixels				= -extraPixels;
				List<int> tempPixels = new List<int>();
				tempPixels.AddRange(pixels);
				while( extraPixels > 0 )
				{
					if( tempPixels[index] > 0 ) // don't want to take possible 0 pixel closed segment
					{
						tempPixels[index]--;
						extraPixels--;
					}
					index						= ( index + 1 ) % tempPixels.Count;
				}
				return tempPixels;
			}
			/// <summary>
			/// Same round robin as removeExtraPixels, but adding. Entries of zero stay zero, so
			/// zero-length segments stay invisible.
			/// </summary>
			private List<int> addMissingPixels(int pixelsMissing, List<int> pixels)
			{
				int index					= 0;
				List<int> tempPixels = new List<int>();
				tempPixels.AddRange(pixels);
				while( pixelsMissing > 0 )
				{
					if( tempPixels[index] > 0 ) // don't want to add pixels to closed segment
					{
						tempPixels[index]++;
						pixelsMissing--;
					}
					index						= ( index + 1 ) % tempPixels.Count;
				}
				return tempPixels;			
			}
			#endregion

			#region legend methods
			/// <summary>
			/// Draws up to four legend entries from left to right in a fixed order: alternate
			/// panel, method, gap, opening. Each entry uses the brush and label of the first
			/// matching segment. Each starts 20 pixels after the previous entry's end, with a fixed
			/// width of 110, 252, 158 or 120 pixels. Example: the first entry starts at x
			/// 2+0+20=22, and a method entry after it starts at 22+110+20=152.
			/// </summary>
			protected void drawLegend ( Graphics graphics, Pen pen, Rectangle topDrawingArea, 
				List<WallSegment> segments )
			{

				//at first, the start point for the legend is the starting point for the top drawing area
				Rectangle lastLegendArea		= new Rectangle( topDrawingArea.X , topDrawingArea.Y , 0 , topDrawingArea.Height);
				if ( segmentsContainsAlternatePanel(segments) )
				{
					//draw the text for alternate panels, because we really don't care what kind it is in this case
					WallSegment alternatePanel			= getFirstAlternatePanel(segments);
					lastLegendArea		= drawLegend( graphics, alternatePanel.Tag as Brush, pen, "= "+alternatePanel.Type, lastLegendArea, 110);
				}

				if( segmentsContainsMethod(segments) )
				{
					//get the type of the method(just the 1st method in the list covers all cases in the list)
					WallSegment segment			= getFirstMethod ( segments);
					lastLegendArea		= drawLegend( graphics, segment.Tag as Brush, pen, "= "+segment.Type, lastLegendArea, 252);
				}
				if( segmentsContainsUnbraced(segments) )
				{
					WallSegment segment		= getFirstUnbraced(segments);
					lastLegendArea		= drawLegend( graphics, segment.Tag as Brush, pen, "= "+segment.Type+" Wall Segment", lastLegendArea, 158);
				}
				if( segmentsContainsOpenings(segments) )
				{
					WallSegment segment		= getFirstOpening(segments);
					lastLegendArea		= drawLegend( graphics, segment.Tag as Brush, pen, "= "+segment.Type, lastLegendArea, 120);
				}
			}
			/// <summary>
			/// Only gap segments whose label contains Unbraced match. A continuously sheathed gap
			/// carries the sheathing method's text instead and appears in the legend only if that
			/// text matches another test.
			/// </summary>
			protected bool segmentsContainsUnbraced( List<WallSegment> segments )
			{
				bool containsContinuous	= false;
				foreach( WallSegment segment in segments )
				{
					if( isUnbraced( segment ))
					{
						containsContinuous	= true;
					}
				}
				return containsContinuous;
			}

			protected bool isUnbraced( WallSegment segment )
			{
				return segment.Type.Contains("Unbraced");
			}

			protected WallSegment getFirstUnbraced( List<WallSegment> segments )
			{
				WallSegment first	= null;
				foreach( WallSegment segment in segments )
				{
					if( isUnbraced( segment ))
					{
						first	= segment;
						return first;
					}
				}
				return first;
			}

			protected bool segmentsContainsOpenings( List<WallSegment> segments )
			{
				bool containsContinuous	= false;
				foreach( WallSegment segment in segments )
				{
					if( isOpening( segment ))
					{
						containsContinuous	= true;
					}
				}
				return containsContinuous;
			}

			/// <summary>
			/// Matches the Wall Opening label set in getOpenings. Zero-length openings are removed
			/// before the legend is drawn, so if every opening has zero length no opening entry
			/// appears.
			/// </summary>
			protected bool isOpening( WallSegment segment )
			{
				return segment.Type.Contains("Opening");
			}

			protected WallSegment getFirstOpening( List<WallSegment> segments )
			{
				WallSegment first	= null;
				foreach( WallSegment segment in segments )
				{
					if( isOpening( segment ))
					{
						first	= segment;
						return first;
					}
				}
				return first;
			}

			protected bool segmentsContainsMethod( List<WallSegment> segments )
			{
				bool containsMethod	= false;
				foreach( WallSegment segment in segments )
				{
					if( isMethod( segment ))
					{
						containsMethod	= true;
					}
				}
				return containsMethod;
			}

			protected WallSegment getFirstMethod( List<WallSegment> segments )
			{
				WallSegment first	= null;
				foreach( WallSegment segment in segments )
				{
					if( isMethod( segment ))
					{
						first	= segment;
						return first;
					}
				}
				return first;
			}

			/// <summary>
			/// Same text test as the control's own isMethod, so the legend and the fill brush
			/// agree.
			/// </summary>
			protected bool isMethod( WallSegment segment )
			{
				return ( segment.Type.Contains ("Method") || segment.Type.Contains ("Sheathing"));
			}

			protected WallSegment getFirstAlternatePanel( List<WallSegment> segments )
			{
				WallSegment first	= null;
				foreach( WallSegment segment in segments )
				{
					if( isAlternatePanel( segment ))
					{
						first	= segment;
						return first;
					}
				}
				return first;
			}

			protected bool segmentsContainsAlternatePanel( List<WallSegment> segments )
			{
				bool containsAlternatePanel	= false;
				foreach( WallSegment segment in segments )
				{
					if( isAlternatePanel( segment ))
					{
						containsAlternatePanel	= true;
					}
				}
				return containsAlternatePanel;
			}

			/// <summary>
			/// A segment is an alternate panel when its label contains IRC, ISB or ISP. A label
			/// that also passes the method test produces two legend entries.
			/// </summary>
			protected bool isAlternatePanel( WallSegment segment )
			{
				return (segment.Type.Contains ("IRC") || segment.Type.Contains ("ISB")
					|| segment.Type.Contains ("ISP"));
			}

			/// <summary>
			/// Each tick is a silver vertical line from 16 pixels above to 8 pixels below the
			/// point, crossed by a short black slash from 14 to 6 pixels above it.
			/// </summary>
			protected void drawMeasurePoint( Graphics graphics, Point measurePoint, Pen standardLinePen, Pen dimensionLinePen )
			{
				graphics.DrawLine ( dimensionLinePen, measurePoint.X, (measurePoint.Y-16), measurePoint.X, (measurePoint.Y + 8) );
				graphics.DrawLine ( standardLinePen, ( measurePoint.X - 4), (measurePoint.Y - 14), (measurePoint.X + 4), (measurePoint.Y -6));
			}

			/// <summary>
			/// Moves the area to 20 pixels past the previous entry's right edge, sets the given
			/// width and returns the area, so the next entry can follow it.
			/// </summary>
			protected Rectangle drawLegend( Graphics graphics, Brush brush, Pen pen, string legendString,  Rectangle legendArea, int width)
			{
				// where to begin the legend
				legendArea.X			= legendArea.X + legendArea.Width + 20;
				//what size legend area we are using for this legendString
				legendArea.Width		= width;

				drawLegend(graphics, legendArea, pen, brush, legendString);

				//the new starting point for the next legend is the end of this legend's starting point
				return legendArea;

			}

			/// <summary>
			/// The swatch is WALL_HEIGHT wide and 10 pixels high, centred vertically in the band.
			/// The text sits 5 pixels to its right and 2 pixels higher.
			/// </summary>
			protected void drawLegend( Graphics graphics, Rectangle methodBox, Pen pen, Brush brush, string legendString )
			{
				Rectangle panel	= new Rectangle( methodBox.X, methodBox.Y+((methodBox.Height/2)-5), WALL_HEIGHT, 10);
				graphics.FillRectangle( brush, panel );
				graphics.DrawRectangle( pen, panel );
				graphics.DrawString( legendString, new Font( FONT_FAMILY, 8.25F), new SolidBrush(Color.Black), (panel.X+panel.Width+5), (panel.Y-2) );
			}
			#endregion

			#region misc
			/// <summary>
			/// Centres a Width by Height box in the area: X is offset by half the area width less
			/// half of Width, and Y by half the area height less half of Height. For the default
			/// size, area (2,50,769,53) with 22 and 750 gives X 2+384−375=11 and Y 50+26−11=65.
			/// </summary>
			protected Point getStartPoint( Rectangle DrawingArea, int Height, int Width )
			{
				int height	= DrawingArea.Y+((DrawingArea.Height/2)-(Height/2));
				int width	= DrawingArea.X+((DrawingArea.Width/2)-(Width/2));

				return new Point ( width, height );
			}

			/// <summary>
			/// Fills the whole area with white, covering what the previous paint left in the reused
			/// bitmap, then draws a blue-grey border.
			/// </summary>
			protected void drawWorkArea( Graphics graphics, Rectangle rectangle )
			{
				Color color			= Color.White;
				SolidBrush brush	= new SolidBrush( color );
				graphics.FillRectangle( brush, rectangle );
				Pen pen				= new Pen( Color.FromArgb(127,157,185));
				graphics.DrawRectangle( pen, rectangle.X, rectangle.Y, rectangle.Width, rectangle.Height );
			}

			/// <summary>
			/// Pens shared by all drawing calls of this renderer.
			/// </summary>
			protected Pen blackPen = new Pen ( Color.Black, 1 );
			protected Pen silverPen = new Pen ( Color.Silver , 1 );

			#endregion
		}
		#endregion
	}
}

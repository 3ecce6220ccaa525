/*
 * Wraps a background image scenery object as a draggable canvas shape. The constructor links the
 * two objects, loads and downsizes the image file if it exists, and puts the shape on a layer.
 * Draw first undoes the rotation and offset from the previous draw. It then rebuilds the outline
 * rectangle and image child through doDrawing, and reapplies the offset and the image heading. The
 * mouse handlers swap the outline pen for hover feedback, and the hidden flag set by doDrawing
 * tells OnMouseLeave whether to redraw.
 */
using System;
using System.Collections.Generic;
using System.Windows.Forms;
using UMD.HCIL.Piccolo;
using System.Drawing;
using AMS.Profile;
using WelnoVex.AirportDesignEditor.Helpers;
using WelnoVex.Flightsim.Scenery.SceneryElement;
using UMD.HCIL.Piccolo.Nodes;
using UMD.HCIL.Piccolo.Event;
using System.Drawing.Imaging;
using WelnoVex.AirportDesignEditor.Enumerations;
using System.IO;

namespace WelnoVex.AirportDesignEditor.Shapes
{
    /// <summary>
    /// The <see cref="SYRITIABackGroundImage"/> class implements a background based on a image (jpg).
    /// </summary>
    [Serializable]
    public class SYRITIABackGroundImage : SYRITIAShapeBase
    {
        #region Properties

        /// <summary>
        /// The wrapped scenery object, the same instance stored in sceneryObject, kept with its own
        /// type for its file name, sizes, quality, heading and visibility.
        /// </summary>
        private BackGroundImage image;

        /// <summary>
        /// Set by ResampleImage; while false, doDrawing draws only the outline rectangle and adds
        /// no image child.
        /// </summary>
        private bool imageFileFound;

        /// <summary>
        /// A list of all the Edges that currently make up this shape.
        /// </summary>
        List<SYRITIAEdge> edgeList = new List<SYRITIAEdge>();
        #endregion

        #region Constructors

        /// <summary>
        /// The default constructor.
        /// </summary>
        public SYRITIABackGroundImage()
        {
        }

        /// <summary>
        /// The constructor accepting a <see cref="BackGroundImage"/> object to wrap.
        /// </summary>
        /// <param name="pImage">The <see cref="BackGroundImage"/> object to wrap.</param>
        public SYRITIABackGroundImage(BackGroundImage pImage)
        {
            this.sceneryObject = pImage;
            this.image = pImage;
            this.displayName = pImage.Name;
            // The Tag links the scenery object back to this wrapper.
            pImage.Tag = this;

            this.drawn = false;
            this.IsDraggable = true;
            this.shapeType = ShapeType.Image;

            // When the file is missing, no bitmap is loaded and imageFileFound stays false, so
            // only the outline is drawn.
            if (File.Exists(this.image.Filename))
            {
                this.ResampleImage();
            }

            G.Layers.AssignLayer(this);
        }

        /// <summary>
        /// Reloads the image from disk and scales it to the quality percentage; it is public, so it
        /// can be run again after the file or quality changes.
        /// </summary>
        public void ResampleImage()
        {
                    this.imageFileFound = true;

                    if (this.image != null)
                    {
                        try
                        {
                            // Reading all bytes first closes the file once the bytes are in
                            // memory, unlike decoding straight from the file.
                            byte[] jpgBytes = File.ReadAllBytes(image.Filename);
                            using (MemoryStream utf8Stream = new MemoryStream(jpgBytes))
                            {
                                System.Drawing.Image utf8Image = System.Drawing.Image.FromStream(utf8Stream);
                                image2Use = (Bitmap)utf8Image;
                            }

                            // The target size is the original size scaled by Quality as a
                            // percentage and truncated to int: 2000 x 1500 at quality 50 gives
                            // 1000 x 750.
                            var width = (int)(this.image.OriginalWidth * this.image.Quality / 100.00);
                            var height = (int)(this.image.OriginalHeight * this.image.Quality / 100.00);

                            var newSize = new Size(width, height);
                            Bitmap newImage = U.ResampleImage(image2Use, newSize);
                            // If the resample returns null, the full-size decoded bitmap stays in
                            // use.
                            if (newImage != null)
                            {
                                this.image2Use = newImage;
                            }
                        }
                        catch (Exception e)
                        {
                            // Any failure to read, decode or resample ends with this warning;
                            // image2Use keeps whatever was assigned before the failure.
                            MessageBox.Show("We are sorry but SYRITIA could not load this file.  This may be because of the size or format of the image.  You could try resizing the image and/or changing the format using an image manipulation tool and try again.", "Background Image", MessageBoxButtons.OK, MessageBoxIcon.Warning);
                            return;
                        }
                    }
                }

        #endregion

        #region Operations

        /// <summary>
        /// Highlights the outline of this image when the cursor enters it, unless outlines are switched off
        /// or the image is selected.
        /// </summary>
        /// <param name="e">The location the cursor entered.</param>
        public override void OnMouseEnter(PInputEventArgs e)
        {
            // Exceptions while updating the hover pen are swallowed.
            try
            {
                // With no settings object, the highlight is shown; the ShowAreaOutlines setting
                // defaults to true.
                if (G.Settings != null)
                {
                    if (!G.Settings.GetValue("GENERAL", "ShowAreaOutlines", true))
                    {
                        return;
                    }
                }

                // A selected image keeps its selection pen, so hovering does not replace it.
                if (this.selected)
                {
                    return;
                }

                this.Pen = new Pen(Color.Plum, 30.0f);

                base.OnMouseEnter(e);
            }
            catch
            {
                return;
            }
        }

        /// <summary>
        /// Removes the highlight from this image when the cursor leaves it, unless the image is selected.
        /// </summary>
        /// <param name="e">The location the cursor left.</param>
        public override void OnMouseLeave(PInputEventArgs e)
        {
            try
            {
                if (this.selected)
                {
                    return;
                }

                // Restores the black 0.5 pen that Normal drawing uses.
                this.Pen = new Pen(Brushes.Black, 0.5f);

                // Only draw if it's not hidden (which it already is)
                if (!this.hidden)
                {
                    this.Draw(DrawType.Normal);
                }

                base.OnMouseLeave(e);
            }
            catch
            {
                return;
            }
        }

        /// <summary>
        /// Draws the image and rotates it to its heading.
        /// </summary>
        /// <param name="drawType">The way to draw the shape.</param>
        public override void Draw(DrawType drawType)
        {
            base.Draw(drawType);

            // The previous heading and offset are reversed before redrawing, the same scheme as
            // SYRITIAHandlePlus.
            if (drawn)
            {
                // Example: drawn at heading 30 and now at 45, this rotates by -30 and the later
                // RotateBy adds 45, giving a net 45 instead of 75.
                this.RotateBy((float)-currentHeading);
                this.ReverseOffset();
            }

            this.drawn = true;
            this.doDrawing(drawType);
            this.SetOffset();
            this.RotateBy((float)image.Heading);
            // Remembers the applied rotation so the next redraw can undo it.
            currentHeading = (float)image.Heading;

            this.Repaint();
        }

        /// <summary>
        /// True when the last doDrawing call used DrawType.Hidden; OnMouseLeave skips its redraw
        /// then.
        /// </summary>
        private bool hidden = false;

        /// <summary>
        /// The bitmap that is drawn: the resampled copy, or the decoded original when resampling
        /// returned null.
        /// </summary>
        private Bitmap image2Use;

        public Bitmap Image2Use
        {
            get { return this.image2Use; }
            set { this.image2Use = value; }
        }

        /// <summary>
        /// Do the actual drawing of this image.
        /// </summary>
        /// <param name="drawType">The way to draw the shape.</param>
        private void doDrawing(DrawType drawType)
        {
            // Any exception during drawing is dropped, leaving the children added before it.
            try
            {
                float rPixelWidth = this.image.Width;
                float rPixelHeight = this.image.Height;

                this.hidden = drawType == DrawType.Hidden;
                switch (drawType)
                {
                    case DrawType.Hidden:
                        break;
                    case DrawType.Normal:
                        if (this.image.Visible)
                        {
                            // The rectangle is centred on the node origin: a 100 x 60 image spans
                            // -50 to 50 by -30 to 30, so the heading rotation turns it about its
                            // centre.
                            this.AddRectangle(-(rPixelWidth / 2.0f), -(rPixelHeight / 2.0f), rPixelWidth, rPixelHeight);
                            // With SelectImagesByEdge on, the brush is null and the interior is
                            // unfilled; otherwise a transparent brush fills it without showing.
                            this.Brush = (bool)G.Settings.GetValue("GENERAL", "SelectImagesByEdge", false) ? null : Brushes.Transparent;
                            this.Pen = new Pen(Brushes.Black, 0.5f);
                            // Children are not pickable, so picking does not land on the image or
                            // the cross lines.
                            this.ChildrenPickable = false;
                            if (this.imageFileFound)
                            {
                                PImage pImage = new PImage(this.image2Use);
                                pImage.SetBounds(-(rPixelWidth / 2.0f), -(rPixelHeight / 2.0f), rPixelWidth, rPixelHeight);
                                this.AddChild(pImage);
                            }
                        }
                        // SetColors runs only for Normal drawing and hides the whole shape at
                        // night.
                        this.SetColors();
                        break;
                    case DrawType.Selected:
                        if (this.image.Visible)
                        {
                            this.AddRectangle(-(rPixelWidth / 2.0f), -(rPixelHeight / 2.0f), rPixelWidth, rPixelHeight);
                            this.Brush = (bool)G.Settings.GetValue("GENERAL", "SelectImagesByEdge", false) ? null : Brushes.Transparent;
                            this.Pen = new Pen(Brushes.Orange, 1.5f);
                            this.ChildrenPickable = false;

                            if (imageFileFound)
                            {
                                PImage pImage = new PImage(this.image2Use);
                                pImage.SetBounds(-(rPixelWidth / 2.0f), -(rPixelHeight / 2.0f), rPixelWidth, rPixelHeight);
                                this.AddChild(pImage);
                            }
                            

                            // Selected drawing adds two red diagonals, corner to corner, marking
                            // an X across the image.
                            PPath pPathA = PPath.CreateLine(-(rPixelWidth/2.0f), -(rPixelHeight / 2.0f), (rPixelWidth / 2.0f), (rPixelHeight / 2.0f));
                            pPathA.Pen = new Pen(Brushes.Red, 2.5f);
                            this.AddChild(pPathA);

                            PPath pPathB = PPath.CreateLine((rPixelWidth / 2.0f), -(rPixelHeight / 2.0f), -(rPixelWidth / 2.0f), (rPixelHeight / 2.0f));
                            pPathB.Pen = new Pen(Brushes.Red, 2.5f);
                            this.AddChild(pPathB);
                        }
                        break;
                }
            }
            catch (Exception e)
            {
            }
        }

        public override void SetColors()
        {
            // Background images are hidden entirely in night mode rather than darkened.
            this.Visible = !G.Night;
        }

        /// <summary>
        /// Returns the byte length of image2Use re-encoded as JPEG in memory, not the file's size
        /// on disk; image2Use must be set.
        /// </summary>
        public long GetJpgImageFileSize
        {
            get
            {
                long sizeOut;
                using (MemoryStream s = new MemoryStream())
                {
                    this.image2Use.Save(s, ImageFormat.Jpeg);
                    s.Flush();
                    s.Seek(0, SeekOrigin.Begin);
                    sizeOut = s.Length;
                }

                return sizeOut;

            }
        }

        #endregion
    }
}

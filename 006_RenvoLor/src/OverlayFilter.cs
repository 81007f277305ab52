/*
 * Passes RGB32 video through unchanged in format while drawing a keyed list of text overlays onto
 * each frame with GDI+. Callers add, remove or clear overlays by integer id at any time. Those
 * methods and Transform all take m_Lock, so the list never changes while a frame is being drawn.
 * Input and output must carry identical media types, so the output frame has the same size and
 * layout as the input. With no overlays a frame is copied byte for byte; otherwise the text is
 * drawn onto the input buffer itself and the result is copied into the output buffer.
 */
using System;
using System.Collections.Generic;
using System.Windows;

namespace RenvoLor {
    class OverlayFilter : TransformFilter {

        /// <summary>
        /// Overlays in insertion order, keyed by caller id. AddTextOverlay keeps the ids unique,
        /// and Transform draws the overlays in list order, so later entries paint over earlier
        /// ones.
        /// </summary>
        List<KeyValuePair<int, Overlay>> m_overlays = new List<KeyValuePair<int, Overlay>>();

        /// <summary>
        /// Drawing parameters for one text overlay; only pos.X and pos.Y are read when drawing, as
        /// the top-left point of the text.
        /// </summary>
        struct Overlay {
            public string text;
            public Rect pos;
            public System.Drawing.Color color;
            public float fontSize;

            /// <summary>
            /// Starts with a zero rectangle, an empty Color and a 16-point size; AddTextOverlay
            /// then overwrites color, size and position.
            /// </summary>
            public Overlay(string overlayText) {
                this.text = overlayText;
                this.pos = new Rect(0, 0, 0, 0);
                this.color = new System.Drawing.Color();
                this.fontSize = 16.0f;
            }

        }

        internal OverlayFilter() : base("Overlay") {

        }

        /// <summary>
        /// Accepts only video with the RGB32 subtype and a VideoInfo format block at least as large
        /// as VideoInfoHeader with a non-null pointer; every other type fails with E_FAIL.
        /// </summary>
        public override int CheckInputType(AMMediaType pmt) {
            if (pmt.majorType != MediaType.Video)
                return COMHelper.E_FAIL;
            if (pmt.subType != MediaSubType.RGB32)
                return COMHelper.E_FAIL;
            if (pmt.formatType == FormatType.VideoInfo && pmt.formatSize >= System.Runtime.InteropServices.Marshal.SizeOf(typeof(VideoInfoHeader)) && (pmt.formatPtr != IntPtr.Zero))
                return COMHelper.S_OK;
            return COMHelper.E_FAIL;
        }

        /// <summary>
        /// Requiring the output type to equal the input type lets Transform treat both buffers as
        /// bitmaps of the same width, height and stride.
        /// </summary>
        public override int CheckTransform(AMMediaType mtIn, AMMediaType mtOut) {
            return AMMediaType.AreEquals(mtIn, mtOut) ? COMHelper.NOERROR : COMHelper.VFW_E_INVALIDMEDIATYPE;
        }

        public override int DecideBufferSize(ref IMemAllocatorImpl pAlloc, ref AllocatorProperties prop) {

            if (!Output.IsConnected)
                return COMHelper.VFW_E_NOT_CONNECTED;

            AllocatorProperties _Request = new AllocatorProperties();

            BitmapInfoHeader bih = (BitmapInfoHeader)Output.CurrentMediaType;
            if (bih == null)
                return COMHelper.VFW_E_INVALIDMEDIATYPE;

            // The buffer is the larger of the computed bitmap size and the header's ImageSize, and
            // a single buffer is requested.
            prop.cbBuffer = bih.GetBitmapSize();
            if (prop.cbBuffer < bih.ImageSize)
                prop.cbBuffer = bih.ImageSize;
            prop.cBuffers = 1;

            // _Request receives the properties the allocator actually grants; only the allocator's
            // result code is returned.
            return pAlloc.SetProperties(prop, _Request);
        }

        /// <summary>
        /// Offers exactly one output type, a copy of the connected input type; positions above zero
        /// report no more items.
        /// </summary>
        public override int GetMediaType(int iPosition, ref AMMediaType pMediaType) {

            if (iPosition > 0)
                return COMHelper.VFW_S_NO_MORE_ITEMS;

            if (pMediaType == null)
                return COMHelper.E_INVALIDARG;

            if (!Input.IsConnected)
                return COMHelper.VFW_E_NOT_CONNECTED;

            AMMediaType.Copy(Input.CurrentMediaType, ref pMediaType);
            return COMHelper.NOERROR;
        }

        public override int Transform(ref IMediaSampleImpl pIn, ref IMediaSampleImpl pOut) {
            lock (m_Lock) {
                // Preroll samples return at once, with nothing copied or drawn into the output
                // sample.
                if (pIn.IsPreroll() == COMHelper.S_OK)
                    return COMHelper.NOERROR;

                int _length = pIn.GetActualDataLength();
                pOut.SetActualDataLength(_length);

                IntPtr _inBuffer;
                IntPtr _outBuffer;

                pIn.GetPointer(out _inBuffer);
                pOut.GetPointer(out _outBuffer);

                // Without overlays the frame is copied unchanged, skipping all GDI+ work.
                if (m_overlays.Count == 0) {
                    COMHelper.API.CopyMemory(_outBuffer, _inBuffer, _length);
                    return COMHelper.S_OK;
                }


                BitmapInfoHeader bihIn = (BitmapInfoHeader)Input.CurrentMediaType;
                BitmapInfoHeader bihOut = (BitmapInfoHeader)Output.CurrentMediaType;
                // The bitmaps wrap the sample buffers directly with a stride of Width * 4, so
                // drawing on _bitmapIn writes into the input sample's memory. Example: a
                // 640-pixel-wide frame gives a stride of 2560 bytes.
                System.Drawing.Bitmap _bitmapIn = new System.Drawing.Bitmap(bihIn.Width, bihIn.Height, bihIn.Width * 4, System.Drawing.Imaging.PixelFormat.Format32bppRgb, _inBuffer);
                System.Drawing.Bitmap _bitmapOut = new System.Drawing.Bitmap(bihOut.Width, bihOut.Height, bihOut.Width * 4, System.Drawing.Imaging.PixelFormat.Format32bppRgb, _outBuffer);


                // Rotate180FlipX amounts to a vertical flip; it turns the bottom-up row order of
                // the frame buffer upright, so text is drawn the right way up with pos measured
                // from the top.
                _bitmapIn.RotateFlip(System.Drawing.RotateFlipType.Rotate180FlipX);

                System.Drawing.Graphics Graph = System.Drawing.Graphics.FromImage(_bitmapIn);

                foreach (var overlay in m_overlays) {
                    // Brush and font are created per overlay and disposed straight after drawing,
                    // since each overlay can have its own color and size.
                    System.Drawing.SolidBrush aBrush = new System.Drawing.SolidBrush(overlay.Value.color);
                    System.Drawing.Font aFont = new System.Drawing.Font(System.Drawing.FontFamily.GenericSansSerif, overlay.Value.fontSize);
                    Graph.DrawString(overlay.Value.text, aFont, aBrush, (float)overlay.Value.pos.X, (float)overlay.Value.pos.Y, System.Drawing.StringFormat.GenericDefault);
                    aBrush.Dispose();
                    aFont.Dispose();
                }
                Graph.Dispose();


                // The second flip restores the buffer's original row order before the frame is
                // copied out.
                _bitmapIn.RotateFlip(System.Drawing.RotateFlipType.Rotate180FlipX);


                System.Drawing.Graphics GraphOut = System.Drawing.Graphics.FromImage(_bitmapOut);
                // Copies the drawn input at 1:1 into the output bitmap, clipped to the output's
                // bounds.
                GraphOut.DrawImageUnscaledAndClipped(_bitmapIn, new System.Drawing.Rectangle(0, 0, _bitmapIn.Width, _bitmapIn.Height));



                GraphOut.Dispose();
                _bitmapOut.Dispose();
                _bitmapIn.Dispose();


                // Every output frame is marked as a sync point, and the input's timestamps are
                // copied only when GetTime reports S_OK.
                pOut.SetSyncPoint(true);

                long _start, _stop;
                if (COMHelper.S_OK == pIn.GetTime(out _start, out _stop)) {
                    pOut.SetTime(_start, _stop);
                }

                return COMHelper.S_OK;
            }
        }

        /// <summary>
        /// Returns false without changing anything when id is already in use; otherwise appends the
        /// overlay and returns true.
        /// </summary>
        public bool AddTextOverlay(string text, int id, Rect pos, System.Drawing.Color color, float fontSize) {
            lock (m_Lock) {
                foreach (var overlay in m_overlays) {
                    if (overlay.Key == id) {
                        return false;
                    }
                }

                Overlay NewOverlay = new Overlay(text);
                NewOverlay.color = color;
                NewOverlay.fontSize = fontSize;
                // Rect takes x, y, width and height; Transform reads only X and Y, which here are
                // pos.Left and pos.Top.
                Rect formattedPos = new Rect(pos.Left, pos.Top, pos.Right, pos.Bottom);
                NewOverlay.pos = formattedPos;

                m_overlays.Add(new KeyValuePair<int, Overlay>(id, NewOverlay));
                return true;
            }
        }

        public void ClearOverlays() {
            lock (m_Lock) {
                m_overlays.Clear();
            }
        }

        /// <summary>
        /// Returning right after Remove ends the loop before its enumerator is advanced over the
        /// changed list; false means no overlay had this id.
        /// </summary>
        public bool RemoveOverlay(int id) {
            lock (m_Lock) {
                foreach (var overlay in m_overlays) {
                    if (overlay.Key == id) {
                        m_overlays.Remove(overlay);
                        return true;
                    }
                }
                return false;
            }
        }
    }
}

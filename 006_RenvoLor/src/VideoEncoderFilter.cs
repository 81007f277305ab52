/*
 * Renders incoming RGB24 video frames into an H.264 file through a Media Foundation sink writer.
 * Init must run first: it starts Media Foundation, opens the sink writer on the file path,
 * declares an H.264 output stream and an RGB24 input type of m_width by m_height at the rate
 * m_nFps / m_mFps, and begins writing. Each DoRenderSample copies one frame into a new Media
 * Foundation buffer and sample, stamps it from the running frame count and writes it to the
 * stream. Stop finalizes the writer and shuts Media Foundation down again. Rendering and stopping
 * both take m_Lock, so a frame is never written while the writer is being finalized.
 */
using MediaFoundation;
using MediaFoundation.Misc;
using MediaFoundation.ReadWrite;
using System;
using System.Runtime.InteropServices;

namespace RenvoLor {
    class VideoEncoderFilter : BaseRendererFilter {

        /// <summary>
        /// Bytes per pixel; DoRenderSample multiplies it by the width to get the row stride.
        /// </summary>
        int m_bpp = 0;
        VideoInfoHeader m_videoInfo = new VideoInfoHeader();
        /// <summary>
        /// Frames written so far; frame n gets sample time n * m_mFps.
        /// </summary>
        int m_framecount = 0;
        int m_height = 0;
        /// <summary>
        /// Numerator of the frame rate, and the number of 100-nanosecond units in one second, the
        /// time unit Media Foundation uses.
        /// </summary>
        readonly long m_nFps = 10000000L;
        int m_width = 0;
        /// <summary>
        /// Frame duration in 100-nanosecond units, used both as the frame-rate denominator and as
        /// each sample's duration. Example: 400,000 gives 10,000,000 / 400,000 = 25 frames per
        /// second.
        /// </summary>
        long m_mFps = 0;
        Guid m_subType = new Guid();


        int m_audioIdx = -1;
        /// <summary>
        /// Index of the video stream in the sink writer, set by AddStream in Init.
        /// </summary>
        int m_videoIdx = 0;

        /// <summary>
        /// Created in Init and set to null in Stop; DoRenderSample uses it without a null check, so
        /// Init must succeed before frames arrive.
        /// </summary>
        IMFSinkWriter m_sink = null;


        internal VideoEncoderFilter() : base("Video Encoder") {
        }

        public override int CheckMediaType(AMMediaType pmt) {
            lock (m_Lock) {
                if (pmt.majorType != MediaType.Video)
                    return COMHelper.E_FAIL;
                // Only RGB24 matches the input type given to the sink writer in Init.
                if (pmt.subType != MediaSubType.RGB24)
                    return COMHelper.E_FAIL;
                // The format block must be a VideoInfo header at least as large as VideoInfoHeader
                // with a non-null pointer.
                if (pmt.formatType == FormatType.VideoInfo && pmt.formatSize >= Marshal.SizeOf(typeof(VideoInfoHeader)) && (pmt.formatPtr != IntPtr.Zero))
                    return COMHelper.S_OK;
                return COMHelper.E_FAIL;
            }
        }

        public override int Stop() {
            lock (m_Lock) {
                // Finalize_ completes the file on the sink writer; MFShutdown pairs with the
                // MFStartup call in Init.
                if (m_sink != null)
                    m_sink.Finalize_();
                m_sink = null;
                MFExtern.MFShutdown();
                return base.Stop();
            }
        }

        public override int DoRenderSample(ref IMediaSampleImpl _sample) {
            lock (m_Lock) {

                IntPtr srcBytes;
                IMFMediaBuffer media = null;
                IMFSample sample = null;

                int hr = (int)_sample.GetPointer(out srcBytes);

                if (COMHelper.FAILED(hr)) return hr;

                IntPtr data = IntPtr.Zero;

                int maxLength;
                int length;
                // Rows are packed with no padding. Example: 640 x 480 at 3 bytes per pixel gives a
                // stride of 1920 and 921,600 bytes in all.
                int byteCount = m_bpp * m_width * m_height;
                int stride = m_bpp * m_width;


                hr = (int)MFExtern.MFCreateMemoryBuffer(byteCount, out media);


                hr = (int)media.Lock(out data, out maxLength, out length);


                // Copies m_height rows of stride bytes from the DirectShow sample into the locked
                // buffer; the buffer is unlocked before its current length is set and before it is
                // attached to the sample.
                hr = (int)MFExtern.MFCopyImage(data, stride, srcBytes, stride, stride, m_height);

                hr = (int)media.Unlock();


                hr = (int)media.SetCurrentLength(byteCount);

                hr = (int)MFExtern.MFCreateSample(out sample);


                hr = (int)sample.AddBuffer(media);

                // Timestamps come from the frame counter, not from the DirectShow sample's times.
                // Example: with m_mFps of 400,000, frame 3 starts at 1,200,000, that is 0.12 s.
                hr = (int)sample.SetSampleTime(m_framecount * m_mFps);

                hr = (int)sample.SetSampleDuration(m_mFps);

                hr = (int)m_sink.WriteSample(m_videoIdx, sample);

                m_framecount++;

                // Both COM objects are released here once WriteSample has returned.
                Marshal.ReleaseComObject(sample);
                Marshal.ReleaseComObject(media);
                // A failed write, e.g. a full disk, is passed on to the caller.
                return hr;
            }
        }


        /// <summary>
        /// Returns the first failing HRESULT among the checked steps, or else the result of
        /// BeginWriting; the finally block releases both media types on every return path.
        /// </summary>
        public int Init(string filepath) {



            IMFMediaType _mediaTypeIn = null;
            IMFMediaType _mediaTypeOut = null;

            try {
                int hr = (int)MFExtern.MFStartup(0x20070, MFStartup.Full);

                if (COMHelper.FAILED(hr)) return hr;



                IMFAttributes pAttributes;

                hr = (int)MFExtern.MFCreateAttributes(out pAttributes, 1);

                if (COMHelper.FAILED(hr)) return hr;

                hr = (int)MFExtern.MFCreateSinkWriterFromURL(filepath, null, pAttributes, out this.m_sink);

                if (COMHelper.FAILED(hr)) return hr;

                hr = (int)MFExtern.MFCreateMediaType(out _mediaTypeOut);

                if (COMHelper.FAILED(hr)) return hr;

                // The output type defines the encoded stream: H.264, progressive, m_width by
                // m_height, rate m_nFps / m_mFps and square pixels.
                hr = (int)_mediaTypeOut.SetGUID(MFAttributesClsid.MF_MT_MAJOR_TYPE, MFMediaType.Video);

                hr = (int)_mediaTypeOut.SetGUID(MFAttributesClsid.MF_MT_SUBTYPE, MFMediaType.H264);

                hr = (int)_mediaTypeOut.SetUINT32(MFAttributesClsid.MF_MT_INTERLACE_MODE, (int)MFVideoInterlaceMode.Progressive);

                hr = (int)MFExtern.MFSetAttributeSize(_mediaTypeOut, MFAttributesClsid.MF_MT_FRAME_SIZE, m_width, m_height);

                hr = (int)MFExtern.MFSetAttributeRatio(_mediaTypeOut, MFAttributesClsid.MF_MT_FRAME_RATE, (int)m_nFps, (int)m_mFps);

                hr = (int)MFExtern.MFSetAttributeRatio(_mediaTypeOut, MFAttributesClsid.MF_MT_PIXEL_ASPECT_RATIO, 1, 1);

                hr = (int)m_sink.AddStream(_mediaTypeOut, out m_videoIdx);

                if (COMHelper.FAILED(hr)) return hr;


                // The input type repeats the output's size, rate and interlace mode but uses
                // RGB24, the format CheckMediaType lets through, so the sink writer encodes RGB24
                // frames as H.264.
                hr = (int)MFExtern.MFCreateMediaType(out _mediaTypeIn);

                if (COMHelper.FAILED(hr)) return hr;

                hr = (int)_mediaTypeIn.SetGUID(MFAttributesClsid.MF_MT_MAJOR_TYPE, MFMediaType.Video);

                hr = (int)_mediaTypeIn.SetGUID(MFAttributesClsid.MF_MT_SUBTYPE, MFMediaType.RGB24);

                hr = (int)_mediaTypeIn.SetUINT32(MFAttributesClsid.MF_MT_INTERLACE_MODE, (int)MFVideoInterlaceMode.Progressive);

                hr = (int)MFExtern.MFSetAttributeSize(_mediaTypeIn, MFAttributesClsid.MF_MT_FRAME_SIZE, m_width, m_height);

                hr = (int)MFExtern.MFSetAttributeRatio(_mediaTypeIn, MFAttributesClsid.MF_MT_FRAME_RATE, (int)m_nFps, (int)m_mFps);

                hr = (int)MFExtern.MFSetAttributeRatio(_mediaTypeIn, MFAttributesClsid.MF_MT_PIXEL_ASPECT_RATIO, 1, 1);

                hr = (int)m_sink.SetInputMediaType(m_videoIdx, _mediaTypeIn, null);

                if (COMHelper.FAILED(hr)) return hr;

                // BeginWriting follows all stream and input-type setup; WriteSample can be called
                // only after it.
                hr = (int)m_sink.BeginWriting();

                return hr;
            } finally {
                if (_mediaTypeIn != null)
                    Marshal.ReleaseComObject(_mediaTypeIn);
                if (_mediaTypeOut != null)
                    Marshal.ReleaseComObject(_mediaTypeOut);
            }
        }


    }
}

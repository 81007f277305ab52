/*
 * Wraps a DirectShow filter graph that pulls an RTSP stream, decodes its video into a windowless
 * renderer and hands its audio to whatever renderer Render picks. In record mode it also writes
 * the video stream and the audio to files through tee and dump filters. The setters for source,
 * decoder, renderer and file name come first; StartPreview or StartRecord then builds the graph,
 * clears the reference clock and runs it. Callbacks, snapshots, repaint, resize and audio queries
 * act on the interfaces the build stored in fields. StopStream releases every filter and clears
 * those fields so the object can start again, and Dispose calls it.
 */
using System;
using System.Runtime.CompilerServices;
using System.Runtime.InteropServices;
using DirectShowLib;
using DirectShowLib.Utils;
using RenvoLor;
using System.Linq;
using System.Runtime.InteropServices.ComTypes;

namespace RenvoLor
{
    /// <summary>
    /// Owns one graph at a time; the m_ fields are all filled by BuildPreviewGraph or
    /// BuildRecordGraph and emptied by StopStream, so any method touching them depends on a start
    /// having succeeded.
    /// </summary>
    public class Onvif : IDisposable
	{
		/// <summary>
		/// Microsoft and Broadcom pick their own decoder filters; every other value selects the LAV
		/// decoder with the matching hardware acceleration mode, as mapped in AddVideoDecoder.
		/// </summary>
		public enum Decoder {	Microsoft,		DXVA2Native, DXVA2Copyback, IntelQuickSync,		Broadcom, NoAcceleration}
		/// <summary>
		/// Negative codes that share the int return value with raw HRESULTs, so callers see either
		/// one of these or a COM result.
		/// </summary>
		public enum ErrorType : int
		{
			Success		= 0,
			Unspecified	= -1,
			NotRunning	= -2,
			Running		= -3,
			Timeout		= -4
		}
		/// <summary>
		/// Chooses which windowless video renderer AddVideoRenderer creates and which control
		/// interface the preview methods use.
		/// </summary>
		public enum Renderer { Vmr7, Vmr9, Evr }
		private bool						disposedValue;
		/// <summary>
		/// Window the video is drawn into; it is kept between calls so RepaintPreview without an
		/// argument reuses the last handle given.
		/// </summary>
		private IntPtr						m_handle;
		/// <summary>
		/// Callback objects are held in fields so a managed reference stays alive while the sample
		/// grabber calls into them.
		/// </summary>
		private SampleGrabberCB				m_vCallback;
		private SampleGrabberCB				m_aCallback;

		/// <summary>
		/// Read only when a graph is built, so changes take effect at the next start.
		/// </summary>
		private Renderer					m_preview = Renderer.Evr;
		private Decoder						m_accel = Decoder.Microsoft;
		private IGraphBuilder				m_graph;
		private IBaseFilter					m_capture;
		private IBaseFilter					m_aSample;
		private IBaseFilter					m_aDecoder;
		private IBaseFilter					m_vSample;
		private IBaseFilter					m_vDecoder;
		private IBaseFilter					m_vRenderer;
		private IBaseFilter					m_aTee;
		private IBaseFilter					m_vTee;
		private IBaseFilter					m_aDump;
		private IBaseFilter					m_vDump;
		private IFileSourceFilter			m_source;
		private IMediaControl				m_media;
		private IMediaFilter				m_filter;
		private IBasicAudio					m_aBasic;
		private ISampleGrabber				m_vISample;
		private ISampleGrabber				m_aISample;
		private IVMRFilterConfig			m_vV7Filt;
		private IVMRWindowlessControl		m_vV7Ctrl;
		private IVMRFilterConfig9			m_vV9Filt;
		private IVMRWindowlessControl9		m_vV9Ctrl;
		private IMFGetService				m_vMfSvc;
		private IMFVideoDisplayControl		m_vMfCtrl;
		private IQualProp					m_vQualProp;
		/// <summary>
		/// Base path for recorded files; SetFileName appends ".264" and ".wav" to it.
		/// </summary>
		private string						m_file = null;
		/// <summary>
		/// Stream address handed to AddVideoSplitter; it must be set through SetSource before
		/// starting, since a null value makes the Replace call there throw.
		/// </summary>
		private string						m_src = null;
		/// <summary>
		/// m_previewRunning is set by both start methods, so it also guards the setters during
		/// recording; m_recordRunning is set only by StartRecord.
		/// </summary>
		private bool						m_previewRunning = false;
		private bool						m_recordRunning = false;
		/// <summary>
		/// Service identifier passed to IMFGetService to reach the EVR display control interface.
		/// </summary>
		private static readonly Guid MrVideoRenderService = new Guid(0x1092a86c, 0xab1a, 0x459a, 0xa3, 0x36, 0x83, 0x1f, 0xbc, 0x4d, 0x11, 0xff);

		//----------------------------------------------------------------------------------------------------------------------
		public Onvif()
		{
		}
		//----------------------------------------------------------------------------------------------------------------------
		protected virtual void Dispose(bool disposing)
		{
			// The guard makes repeated Dispose calls, or a finalizer run after Dispose, do nothing
			// further.
			if (!disposedValue)
			{
				if (disposing)
				{
				}
				// StopStream runs on both paths, from the finalizer too, because the graph and
				// filters are COM objects this class released by hand.
				StopStream();
				disposedValue = true;
			}
		}
		public void Dispose()
		{
			// Ne changez pas ce code. Placez le code de nettoyage dans la méthode 'Dispose(bool disposing)'
			Dispose(disposing: true);
			// Dispose(true) has already released the graph, so the finalizer is skipped.
			GC.SuppressFinalize(this);
		}
		~Onvif()
		{
			// Ne changez pas ce code. Placez le code de nettoyage dans la méthode 'Dispose(bool disposing)'
			Dispose(disposing: false);
		}
		//----------------------------------------------------------------------------------------------------------------------
		[MethodImpl(MethodImplOptions.AggressiveInlining)]
		void AddVideoDecoder()
		{
			// Only the LAV branch configures acceleration; Microsoft and Broadcom filters are
			// added with their own defaults.
			if (m_accel == Decoder.Microsoft) m_vDecoder = (IBaseFilter)new MicrosoftDTVDVDVideoDecoder();
			else if (m_accel == Decoder.Broadcom) m_vDecoder = (IBaseFilter)new BroadcomVideoDecoder();
			else
			{
				m_vDecoder = (IBaseFilter)new LAVVideoDecoder();
				ILAVVideoSettings decSettings = (ILAVVideoSettings)m_vDecoder;
				decSettings.SetRuntimeConfig(true);
				decSettings.SetTrayIcon(false);
				// Stays None if m_accel matches no case below.
				LAVHWAccel accel = LAVHWAccel.HWAccel_None;
				switch (m_accel)
				{
					case Decoder.DXVA2Native: accel = LAVHWAccel.HWAccel_DXVA2Native; break;
					case Decoder.DXVA2Copyback: accel = LAVHWAccel.HWAccel_DXVA2; break;
					case Decoder.IntelQuickSync: accel = LAVHWAccel.HWAccel_QuickSync; break;
					case Decoder.NoAcceleration: accel = LAVHWAccel.HWAccel_None; break;
				}
				// Must be set before the filter joins the graph and its pins connect, so the
				// chosen mode is used when decoding starts.
				decSettings.SetHWAccel(accel);
			}
			// The renderer is added after this, and BuildPreviewGraph connects the pins only once
			// both exist.
			m_graph.AddFilter(m_vDecoder, "Video Decoder");
		}
		//----------------------------------------------------------------------------------------------------------------------
		[MethodImpl(MethodImplOptions.AggressiveInlining)]
		void AddVideoRenderer()
		{
			// Each renderer is put in windowless mode with one stream and aspect mode None, so the
			// picture stretches to whatever rectangle ResizePreview sets.
			switch (m_preview)
			{
				case Renderer.Vmr7:
					m_vRenderer = (IBaseFilter)new VideoMixingRenderer();
					m_vV7Filt	= (IVMRFilterConfig)m_vRenderer;
					// Windowless mode must be set before the renderer is connected; afterwards the
					// video only appears once RepaintPreview supplies a clipping window.
					m_vV7Filt.SetRenderingMode(VMRMode.Windowless);
					m_vV7Filt.SetNumberOfStreams(1);
					m_vV7Ctrl	= (IVMRWindowlessControl)m_vRenderer;
					m_vV7Ctrl.SetAspectRatioMode(VMRAspectRatio.None);
					break;
				case Renderer.Vmr9:
					m_vRenderer = (IBaseFilter)new VideoMixingRenderer9();
					m_vV9Filt	= (IVMRFilterConfig9)m_vRenderer;
					m_vV9Filt.SetRenderingMode(VMRMode9.Windowless);
					m_vV9Filt.SetNumberOfStreams(1);
					m_vV9Ctrl	= (IVMRWindowlessControl9)m_vRenderer;
					m_vV9Ctrl.SetAspectRatioMode(VMRAspectRatio9.None);
					break;
				case Renderer.Evr:
					m_vRenderer = (IBaseFilter)new EnhancedVideoRenderer();
					m_vMfSvc	= (IMFGetService)m_vRenderer;
					Guid service = MrVideoRenderService;
					Guid iid = typeof(IMFVideoDisplayControl).GUID;
					// The EVR exposes its display control only through this service lookup, not by
					// casting the filter.
					m_vMfSvc.GetService(ref service, ref iid, out object obj);
					m_vMfCtrl	= (IMFVideoDisplayControl)obj;
					m_vMfCtrl.SetAspectRatioMode(MFVideoARMode.None);
					break;
			}
			// Every renderer branch supports IQualProp, which GetPreviewFramerate reads.
			m_vQualProp	= (IQualProp)m_vRenderer;
			m_graph.AddFilter(m_vRenderer, "Video Renderer");
		}
		//----------------------------------------------------------------------------------------------------------------------
		[MethodImpl(MethodImplOptions.AggressiveInlining)]
		bool AddVideoSplitter()
		{
			// The same filter is used as capture source and as IFileSourceFilter, through which
			// the address is loaded.
			m_capture = (IBaseFilter)new RTSPSourceFilter();
			m_source = (IFileSourceFilter)m_capture;
			int ret = 0;
			byte cnt = 0;
			do
			{
				ret = m_source.Load(m_src.Replace("rtsp://", "rtspt://"), null);
				++cnt;
			} while (ret == -2147467259 && cnt < 3);
			// Returning false before AddFilter leaves the filter out of the graph; the caller's
			// StopStream then releases it through m_capture.
			if (ret == -2147467259) return false;
			m_graph.AddFilter(m_capture, "Capture");
			return true;
		}
		//----------------------------------------------------------------------------------------------------------------------
		void GetAudioOutputFilter(out IBaseFilter filter, string name="")
		{
			// Audio renderer devices are enumerated, and each DsDevice is disposed in the finally
			// block whether or not a match binds.
			DsDevice[] capDevices = DsDevice.GetDevicesOfCat(FilterCategory.AudioRendererCategory);
			DsDevice capDevice = null;
			try
			{
				// A non-empty name matches any device whose name contains it; an empty name looks
				// for the exact default DirectSound entry. If nothing matches, Find returns null,
				// capDevice.Mon throws, and the catch sets filter to null.
				if(name != "") capDevice = capDevices.ToList().Find(x => x.Name.Contains(name));
				else capDevice = capDevices.ToList().Find(x => x.Name == "Default DirectSound Device");
				IMoniker moniker = capDevice.Mon;
				Guid iid = typeof(IBaseFilter).GUID;
				// Binding the moniker creates the renderer filter instance itself.
				moniker.BindToObject(null, null, ref iid, out object source);
				filter = (IBaseFilter)source;
			}
			catch (Exception)
			{
				filter = null;
			}
			finally
			{
				foreach(DsDevice d in capDevices) d.Dispose();
			}
		}
		//----------------------------------------------------------------------------------------------------------------------
		int BuildPreviewGraph()
		{
			int ret = (int)ErrorType.Success;
			// The graph object is cast to the control, filter and audio interfaces used later by
			// Run, SetSyncSource and the volume methods.
			m_graph	= (IGraphBuilder)new FilterGraph();
			m_media	= (IMediaControl)m_graph;
			m_filter = (IMediaFilter)m_graph;
			m_aBasic	= (IBasicAudio)m_graph;
			// Only the load failure watched in AddVideoSplitter stops the build here.
			if (!AddVideoSplitter()) return (int)ErrorType.Unspecified;
			// The grabber sits before the decoder, so video callbacks receive the stream as it
			// leaves the source, not decoded frames.
			m_vSample = (IBaseFilter)new SampleGrabber();
			m_vISample = (ISampleGrabber)m_vSample;
			m_graph.AddFilter(m_vSample, "Video Sample");
			AddVideoDecoder();
			AddVideoRenderer();
			// The source's pins are looked up by name; a stream without an "Audio" pin gets no
			// audio grabber, so the audio methods later report NotRunning.
			IPin aSrc = DsFindPin.ByName(m_capture, "Audio");
			if(aSrc != null)
			{
				m_aSample = (IBaseFilter)new SampleGrabber();
				m_aISample = (ISampleGrabber)m_aSample;
				m_graph.AddFilter(m_aSample, "Audio Sample");
			}
			IPin vSrc = DsFindPin.ByName(m_capture, "Video");
			// Without a video pin the build fails and StartPreview tears down the filters already
			// added.
			if (vSrc == null) return (int)ErrorType.Unspecified;
			IPin vGrabbIn = DsFindPin.ByDirection(m_vSample, PinDirection.Input, 0);
			m_graph.Connect(vSrc, vGrabbIn);
			IPin vGrabbOut = DsFindPin.ByDirection(m_vSample, PinDirection.Output, 0);
			IPin vDecodeIn = DsFindPin.ByDirection(m_vDecoder, PinDirection.Input, 0);
			m_graph.Connect(vGrabbOut, vDecodeIn);
			IPin vDecodeOut = DsFindPin.ByDirection(m_vDecoder, PinDirection.Output, 0);
			// The two renderer families name their input pin differently, so the name follows
			// m_preview.
			m_vRenderer.FindPin(m_preview == Renderer.Evr ? "EVR Input0" : "VMR Input0", out IPin vRendIn);
			m_graph.Connect(vDecodeOut, vRendIn);
			// Video-only streams end the build here with Success.
			if (aSrc == null) return ret;
			aSrc.EnumMediaTypes(out IEnumMediaTypes aMedSrc);
			IPin pPin, pPinOut;
			try
			{
				bool bFound = false;
				AMMediaType[] aMedia = new AMMediaType[1];
				// Only the first WaveEx media type is inspected; each type is freed before the
				// next Next call, and the enumerator is released in finally.
				while (aMedSrc.Next(1, aMedia, IntPtr.Zero) == 0)
				{
					if (aMedia[0].formatType == FormatType.WaveEx)
					{
						WaveFormatEx aFormat = (WaveFormatEx)Marshal.PtrToStructure(aMedia[0].formatPtr, typeof(WaveFormatEx));
						// The first group of tags gets the ACM wrapper and the second the
						// Microsoft audio decoder; any other tag leaves m_aDecoder null, and the
						// source pin then goes straight to the grabber.
						switch (aFormat.wFormatTag)
						{
							case 0x06:
							case 0x07: m_aDecoder = (IBaseFilter)new ACMWrapper(); m_graph.AddFilter(m_aDecoder, "Audio Decoder"); break;
							case 0x50:
							case 0x55:
							case 0xff:
							case 0x1600:
							case 0x1610: m_aDecoder = (IBaseFilter)new MicrosoftDTVDVDAudioDecoder(); m_graph.AddFilter(m_aDecoder, "Audio Decoder"); break;
						}
						// Set for any WaveEx type, known tag or not, so the loop stops after the
						// first one.
						bFound = true;
					}
					DsUtils.FreeAMMediaType(aMedia[0]);
					if (bFound) break;
				}
			}
			finally { Marshal.ReleaseComObject(aMedSrc); }
			pPin = DsFindPin.ByDirection(m_aSample, PinDirection.Input, 0);
			if (m_aDecoder != null)
			{
				IPin aDecIn = DsFindPin.ByDirection(m_aDecoder, PinDirection.Input, 0);
				m_graph.Connect(aSrc, aDecIn);
				IPin aDecOut = DsFindPin.ByDirection(m_aDecoder, PinDirection.Output, 0);
				m_graph.Connect(aDecOut, pPin);
			}
			else
			{
				m_graph.Connect(aSrc, pPin);
			}
			pPinOut = DsFindPin.ByDirection(m_aSample, PinDirection.Output, 0);
			// Render lets the graph builder find an audio renderer for the grabber's output,
			// adding intermediate filters if it needs them.
			m_graph.Render(pPinOut);
			return ret;
		}
		//----------------------------------------------------------------------------------------------------------------------
		int BuildRecordGraph(bool muteaudio)
		{
			int ret = (int)ErrorType.Success;
			m_graph	= (IGraphBuilder)new FilterGraph();
			m_media	= (IMediaControl)m_graph;
			m_filter = (IMediaFilter)m_graph;
			m_aBasic	= (IBasicAudio)m_graph;
			if (!AddVideoSplitter()) return (int)ErrorType.Unspecified;
			m_vSample = (IBaseFilter)new SampleGrabber();
			m_vISample = (ISampleGrabber)m_vSample;
			m_graph.AddFilter(m_vSample, "Video Sample");
			m_vTee = (IBaseFilter)new InfTee();
			m_graph.AddFilter(m_vTee, "Video Tee");
			// The video dump is fed from the tee ahead of the decoder, so the file gets the stream
			// as received, while the audio dump sits after the decoder and grabber.
			m_vDump = (IBaseFilter)new DumpFilter();
			m_graph.AddFilter(m_vDump, "Video Dump");
			AddVideoDecoder();
			AddVideoRenderer();
			IPin aSrc = DsFindPin.ByName(m_capture, "Audio");
			if(aSrc != null)
			{
				m_aSample = (IBaseFilter)new SampleGrabber();
				m_aISample = (ISampleGrabber)m_aSample;
				m_graph.AddFilter(m_aSample, "Audio Sample");
				m_aTee = (IBaseFilter)new InfTee();
				m_graph.AddFilter(m_aTee, "Audio Tee");
				if(!muteaudio)
				{
					// No audio dump exists when muted, so SetFileName writes only the video file.
					m_aDump = (IBaseFilter)new DumpFilter();
					m_graph.AddFilter(m_aDump, "Audio Dump");
				}
			}
			IPin vSrc = DsFindPin.ByName(m_capture, "Video");
			if (vSrc == null) return (int)ErrorType.Unspecified;
			IPin vGrabbIn	 = DsFindPin.ByDirection(m_vSample, PinDirection.Input, 0);
			m_graph.Connect(vSrc, vGrabbIn);
			IPin vGrabbOut	= DsFindPin.ByDirection(m_vSample, PinDirection.Output, 0);
			IPin vTeeIn		= DsFindPin.ByDirection(m_vTee, PinDirection.Input, 0);
			m_graph.Connect(vGrabbOut, vTeeIn);
			IPin vTeeOut0	= DsFindPin.ByDirection(m_vTee, PinDirection.Output, 0);
			IPin vDumpIn	= DsFindPin.ByDirection(m_vDump, PinDirection.Input, 0);
			// The dump is connected to output 0 first; the tee only offers output 1 after that.
			m_graph.Connect(vTeeOut0, vDumpIn);
			IPin vTeeOut1	= DsFindPin.ByDirection(m_vTee, PinDirection.Output, 1);
			IPin vDecodeIn 	= DsFindPin.ByDirection(m_vDecoder, PinDirection.Input, 0);
			m_graph.Connect(vTeeOut1, vDecodeIn);
			IPin vDecodeOut	= DsFindPin.ByDirection(m_vDecoder, PinDirection.Output, 0);
			m_vRenderer.FindPin(m_preview == Renderer.Evr ? "EVR Input0" : "VMR Input0", out IPin vRendIn);
			m_graph.Connect(vDecodeOut, vRendIn);
			// A stream without audio returns here, so no audio tee or dump is wired.
			if (aSrc == null) return ret;
			aSrc.EnumMediaTypes(out IEnumMediaTypes aMedSrc);
			IPin	aGrabbIn, 
					aGrabbOut, 
					aTeeIn,
					aTeeOut;
			try
			{
				bool bFound = false;
				AMMediaType[] aMedia = new AMMediaType[1];
				while (aMedSrc.Next(1, aMedia, IntPtr.Zero) == 0)
				{
					if (aMedia[0].formatType == FormatType.WaveEx)
					{
						WaveFormatEx aFormat = (WaveFormatEx)Marshal.PtrToStructure(aMedia[0].formatPtr, typeof(WaveFormatEx));
						switch (aFormat.wFormatTag)
						{
							case 0x06:
							case 0x07: m_aDecoder = (IBaseFilter)new ACMWrapper(); m_graph.AddFilter(m_aDecoder, "Audio Decoder"); break;
							case 0x50:
							case 0x55:
							case 0xff:
							case 0x1600:
							case 0x1610: m_aDecoder = (IBaseFilter)new MicrosoftDTVDVDAudioDecoder(); m_graph.AddFilter(m_aDecoder, "Audio Decoder"); break;
						}
						bFound = true;
					}
					DsUtils.FreeAMMediaType(aMedia[0]);
					if (bFound) break;
				}
			}
			finally { Marshal.ReleaseComObject(aMedSrc); }
			aGrabbIn = DsFindPin.ByDirection(m_aSample, PinDirection.Input, 0);
			if (m_aDecoder != null)
			{
				IPin aDecIn = DsFindPin.ByDirection(m_aDecoder, PinDirection.Input, 0);
				m_graph.Connect(aSrc, aDecIn);
				IPin aDecOut = DsFindPin.ByDirection(m_aDecoder, PinDirection.Output, 0);
				m_graph.Connect(aDecOut, aGrabbIn);
			}
			else
			{
				m_graph.Connect(aSrc, aGrabbIn);
			}
			aGrabbOut = DsFindPin.ByDirection(m_aSample, PinDirection.Output, 0);
			aTeeIn = DsFindPin.ByDirection(m_aTee, PinDirection.Input, 0);
			m_graph.Connect(aGrabbOut, aTeeIn);
			if(!muteaudio)
			{
				aTeeOut = DsFindPin.ByDirection(m_aTee, PinDirection.Output, 0);
				IPin aDumpIn = DsFindPin.ByDirection(m_aDump, PinDirection.Input, 0);
				m_graph.Connect(aTeeOut, aDumpIn);
			}
			// Output 1 exists only once output 0 has been connected, so with muted audio output 0
			// is rendered; Render lets the graph builder choose the audio renderer for it.
			aTeeOut = DsFindPin.ByDirection(m_aTee, PinDirection.Output, muteaudio ? 0 : 1);
			m_graph.Render(aTeeOut);
			return ret;
		}
		//----------------------------------------------------------------------------------------------------------------------
		public bool DeviceLost()
		{
			// Returns false when no graph exists, so the caller sees nothing lost before a start.
			if (m_graph == null) return false;
			IMediaEventEx mediaEvent = (IMediaEventEx)m_graph;
			int hr = 0;
			// Drains queued events with a 20 ms wait each; the loop ends when GetEvent reports no
			// event or any failure, or when FreeEventParams fails.
			while(hr == 0)
			{
				hr = mediaEvent.GetEvent(out EventCode evCode, out IntPtr param1, out IntPtr param2, 20);
				if (hr == 0)
				{
					hr = mediaEvent.FreeEventParams(evCode, param1, param2);
					// Completion, abort and device loss all count as losing the stream; the first
					// one found returns at once, leaving any later events queued.
					if(evCode == EventCode.Complete) return true;
					if(evCode == EventCode.ErrorAbort) return true;
					if(evCode == EventCode.DeviceLost) return true;
				}
			}
			return false;
		}
		//----------------------------------------------------------------------------------------------------------------------
		public void SetNotify(IntPtr hNotifyApp, int mNotifyMsg)
		{
			// Needs a built graph, so it must be called after a start to have any effect.
			if (m_graph == null) return;
			IMediaEventEx mediaEvent = (IMediaEventEx)m_graph;
			mediaEvent.SetNotifyWindow(hNotifyApp, mNotifyMsg, IntPtr.Zero);
		}
		//----------------------------------------------------------------------------------------------------------------------
		public int RepaintPreview(IntPtr handle = default(IntPtr))
		{
			// The handle is stored even when not running, so one passed early is used by the next
			// repaint.
			if (handle != IntPtr.Zero) m_handle = handle;
			if (!m_previewRunning) return (int)ErrorType.NotRunning;
			int ret = (int)ErrorType.Unspecified;
			switch (m_preview)
			{
				case Renderer.Vmr7:
					// The result returned is that of setting the clipping window or video window;
					// the repaint result is not checked.
					ret = m_vV7Ctrl.SetVideoClippingWindow(m_handle);
					m_vV7Ctrl.RepaintVideo(m_handle, new ManagedDC(m_handle).pointer);
					break;
				case Renderer.Vmr9:
					ret = m_vV9Ctrl.SetVideoClippingWindow(m_handle);
					m_vV9Ctrl.RepaintVideo(m_handle, new ManagedDC(m_handle).pointer);
					break;
				case Renderer.Evr: ret = m_vMfCtrl.SetVideoWindow(m_handle); m_vMfCtrl.RepaintVideo(); break;
			}
			return ret;
		}
		//----------------------------------------------------------------------------------------------------------------------
		public int ResizePreview(DsRect rect)
		{
			// The rectangle is applied as the destination, and null selects the whole source
			// frame.
			if (!m_previewRunning) return (int)ErrorType.NotRunning;
			switch (m_preview)
			{
				case Renderer.Vmr7: return m_vV7Ctrl.SetVideoPosition(null, rect);
				case Renderer.Vmr9: return m_vV9Ctrl.SetVideoPosition(null, rect);
				case Renderer.Evr: return m_vMfCtrl.SetVideoPosition(null, rect);
			}
			// Reached only if m_preview holds a value outside the three renderers.
			return (int)ErrorType.Unspecified;
		}
		//----------------------------------------------------------------------------------------------------------------------
		public int TakeSnapshot(ref byte[] data, ref int size)
		{
			if (!m_previewRunning) return (int)ErrorType.NotRunning;
			int ret = (int)ErrorType.Success;
			BitmapInfoHeader bmphdr = new BitmapInfoHeader();
			// The header's Size must be filled before GetCurrentImage for the EVR call, and also
			// gives the byte offset of the pixel data in the VMR image.
			bmphdr.Size = Marshal.SizeOf(typeof(BitmapInfoHeader));
			IntPtr bitmap = IntPtr.Zero;
			switch (m_preview)
			{
				case Renderer.Vmr7:
					ret = m_vV7Ctrl.GetCurrentImage(out bitmap);
					if (ret < 0) return ret;
					Marshal.PtrToStructure(bitmap, bmphdr);
					// Pixel size is derived from the header, for example 640 by 480 at 32 bits
					// gives 640*480*4 = 1228800 bytes; data must already be that large or
					// Marshal.Copy throws.
					size = bmphdr.Width * bmphdr.Height * (bmphdr.BitCount / 8);
					Marshal.Copy(new IntPtr(bitmap.ToInt64() + bmphdr.Size), data, 0, size);
					break;
				case Renderer.Vmr9:
					ret = m_vV9Ctrl.GetCurrentImage(out bitmap);
					if (ret < 0) return ret;
					Marshal.PtrToStructure(bitmap, bmphdr);
					size = bmphdr.Width * bmphdr.Height * (bmphdr.BitCount / 8);
					Marshal.Copy(new IntPtr(bitmap.ToInt64() + bmphdr.Size), data, 0, size);
					break;
				case Renderer.Evr:
					MFVideoNormalizedRect  normRect	= new MFVideoNormalizedRect();
					DsRect destRect = new DsRect();
					m_vMfCtrl.GetVideoPosition(normRect, destRect);
					// The display position is zeroed around GetCurrentImage and then restored from
					// destRect, so the window keeps its former layout.
					DsRect newRect	= destRect;
					newRect.left	= 0;
					newRect.top		= 0;
					newRect.right	= 0;
					newRect.bottom	= 0;
					m_vMfCtrl.SetVideoPosition(normRect, newRect);
					int bufSize;
					long tStamp;
					ret = m_vMfCtrl.GetCurrentImage(bmphdr, out bitmap, out bufSize, out tStamp);
					m_vMfCtrl.SetVideoPosition(normRect, destRect);
					if (ret < 0) return ret;
					// EVR reports its own buffer size, which is copied whole and returned as size.
					Marshal.Copy(bitmap, data, 0, bufSize);
					size = bufSize;
					break;
			}
			// The image buffer comes back in COM task memory.
			Marshal.FreeCoTaskMem(bitmap);
			return ret;
		}
		//----------------------------------------------------------------------------------------------------------------------
		public int GetPreviewStatus(ref bool value)
		{
			value = m_previewRunning;
			return (int)ErrorType.Success;
		}
		//----------------------------------------------------------------------------------------------------------------------
		public int GetRecordStatus(ref bool value)
		{
			value = m_recordRunning;
			return (int)ErrorType.Success;
		}
		//----------------------------------------------------------------------------------------------------------------------
		public int GetAudioSamplerate(ref int value)
		{
			// Needs a running graph and an audio grabber, which exists only when the source had an
			// "Audio" pin.
			if (!m_previewRunning && !m_recordRunning) return (int)ErrorType.NotRunning;
			if (m_aSample == null) return (int)ErrorType.NotRunning;
			AMMediaType aMedia = new AMMediaType();
			try
			{
				IPin src = DsFindPin.ByDirection(m_aSample, PinDirection.Output, 0);
				// Reads the format actually agreed on the grabber's output connection, so with a
				// decoder in the path it is the decoded rate.
				src.ConnectionMediaType(aMedia);
				if (aMedia.formatType == FormatType.WaveEx)
				{
					WaveFormatEx fmt = (WaveFormatEx)Marshal.PtrToStructure(aMedia.formatPtr, typeof(WaveFormatEx));
					value = fmt.nSamplesPerSec;
					return (int)ErrorType.Success;
				}
				return (int)ErrorType.Unspecified;
			}
			catch
			{
				return (int)ErrorType.Unspecified;
			}
			finally
			{
				DsUtils.FreeAMMediaType(aMedia);
			}
		}
		//----------------------------------------------------------------------------------------------------------------------
		public int GetAudioStatus(ref bool value)
		{
			// value is true only when the graph reports a volume of exactly 0; any other level, or
			// no graph, gives false. The method always returns Success.
			if (m_aBasic != null)
			{
				m_aBasic.get_Volume(out int vol);
				if (vol == 0)
				{
					value = true;
					return (int)ErrorType.Success;
				}
				value = false;
				return (int)ErrorType.Success;
			}
			value = false;
			return (int)ErrorType.Success;
		}
		//----------------------------------------------------------------------------------------------------------------------
		public int StartPreview()
		{
			// Rejects a second start, including while recording, since StartRecord also sets
			// m_previewRunning.
			if (m_previewRunning) return (int)ErrorType.Running;
			int ret = BuildPreviewGraph();
			// A graph that failed part way is released, so a retry starts from nothing.
			if (ret != (int)ErrorType.Success) { StopStream(); return ret; }
			// With no reference clock the graph renders samples as they arrive, without scheduling
			// them against timestamps.
			m_filter.SetSyncSource(null);
			ret = m_media.Run();
			if (ret >= 0)
			{
				// A failed Run leaves the flag false; otherwise it waits up to 3000 ms for the
				// state. Only a zero result with a state other than Running fails; a non-zero
				// result from GetState still marks the preview as running and is returned.
				ret = m_media.GetState(3000, out FilterState state);
				if (ret == 0) { if (state != FilterState.Running) return (int)ErrorType.Unspecified; }
				m_previewRunning = true;
			}
			return ret;
		}
		//----------------------------------------------------------------------------------------------------------------------
		public int StartRecord(bool muteaudio = false)
		{
			if (m_previewRunning) return (int)ErrorType.Running;
			int ret = BuildRecordGraph(muteaudio);
			if (ret != (int)ErrorType.Success) { StopStream(); return ret; }
			// The dump filters exist only now, so the stored path is applied to them here;
			// m_recordRunning is still false, so the call is not refused.
			SetFileName(m_file);
			m_filter.SetSyncSource(null);
			ret = m_media.Run();
			if (ret >= 0)
			{
				ret = m_media.GetState(3000, out FilterState state);
				if (ret == 0) { if (state != FilterState.Running) return (int)ErrorType.Unspecified; }
				m_previewRunning = true;
				m_recordRunning = true;
			}
			return ret;
		}
		//----------------------------------------------------------------------------------------------------------------------
		public int StopStream()
		{
			// Flags are cleared first so every query reports not running while the teardown goes
			// on.
			m_previewRunning = false;
			m_recordRunning = false;
			// Each step checks its field for null, so this runs after a partial build or a second
			// time without failing, and always returns Success.
			m_media?.Stop();
			m_graph?.RemoveFilter(m_capture);
			if (m_capture != null) Marshal.ReleaseComObject(m_capture);
			m_capture = null;
			m_source = null;
			m_graph?.RemoveFilter(m_vSample);
			if (m_vSample != null) Marshal.ReleaseComObject(m_vSample);
			m_vSample = null;
			m_vISample = null;
			m_graph?.RemoveFilter(m_vTee);
			if (m_vTee != null) Marshal.ReleaseComObject(m_vTee);
			m_vTee = null;
			m_graph?.RemoveFilter(m_vDump);
			if (m_vDump != null) Marshal.ReleaseComObject(m_vDump);
			m_vDump = null;
			m_graph?.RemoveFilter(m_vDecoder);
			if (m_vDecoder != null) Marshal.ReleaseComObject(m_vDecoder);
			m_vDecoder = null;
			// The EVR display control was fetched as its own COM object and is released on its
			// own; the other renderer interfaces are casts of m_vRenderer and are only cleared.
			if (m_vMfCtrl != null) Marshal.ReleaseComObject(m_vMfCtrl);
			m_vMfCtrl = null;
			m_graph?.RemoveFilter(m_vRenderer);
			if (m_vRenderer != null) Marshal.ReleaseComObject(m_vRenderer);
			m_vRenderer = null;
			m_vV7Ctrl = null;
			m_vV7Filt = null;
			m_vV9Ctrl = null;
			m_vV9Filt = null;
			m_vMfSvc = null;
			m_vQualProp = null;
			m_graph?.RemoveFilter(m_aSample);
			if (m_aSample != null) Marshal.ReleaseComObject(m_aSample);
			m_aSample = null;
			m_aISample = null;
			m_graph?.RemoveFilter(m_aTee);
			if (m_aTee != null) Marshal.ReleaseComObject(m_aTee);
			m_aTee = null;
			m_graph?.RemoveFilter(m_aDecoder);
			if (m_aDecoder != null) Marshal.ReleaseComObject(m_aDecoder);
			m_aDecoder = null;
			m_graph?.RemoveFilter(m_aDump);
			if (m_aDump != null) Marshal.ReleaseComObject(m_aDump);
			m_aDump = null;
			// The graph is released last, after each filter has been removed from it.
			if (m_graph != null) Marshal.ReleaseComObject(m_graph);
			m_graph = null;
			m_filter = null;
			m_media = null;
			m_aBasic = null;
			return (int)ErrorType.Success;
		}
		//----------------------------------------------------------------------------------------------------------------------
		public int RegisterCallback(SampleGrabberCB.callback cb)
		{
			int ret;

			if (cb != null)
			{
				// A callback can only be set once a graph has created the video grabber, which
				// means after a start.
				if (m_vISample == null) return (int)ErrorType.NotRunning;
				m_vCallback = new SampleGrabberCB();
				m_vCallback.sampleEvent += cb;
				// Mode 0 asks the grabber to call SampleCB with each media sample.
				ret = m_vISample.SetCallback(m_vCallback, 0);
			}
			else
			{
				m_vCallback = null;
				// Clearing without a graph still returns Success, unlike the audio variant.
				ret = m_vISample != null ? m_vISample.SetCallback(null, 0) : (int)ErrorType.Success;
			}
			return ret;
		}
		//----------------------------------------------------------------------------------------------------------------------
		public void GetDecoderType(out Decoder value)
		{
			value = m_accel;
		}
		//----------------------------------------------------------------------------------------------------------------------
		public void SetDecoderType(Decoder value)
		{
			// Ignored while running because the decoder is chosen only when a graph is built.
			if (m_previewRunning) return;
			m_accel = value;
			return;
		}
		//----------------------------------------------------------------------------------------------------------------------
		public float GetPreviewFramerate(ref float value)
		{
			// Returns ErrorType codes or the HRESULT as a float; the rate itself goes to value.
			if (!m_previewRunning) return (float)ErrorType.NotRunning;
			if (m_vQualProp != null)
			{
				int ret = m_vQualProp.get_AvgFrameRate(out int frameRate);
				// The renderer reports frames per second times 100, so 2500 becomes 25.0.
				value = frameRate / 100.0f;
				return ret;
			}
			return (float)ErrorType.Unspecified;
		}
		//----------------------------------------------------------------------------------------------------------------------
		public void GetRendererType(out Renderer value)
		{
			value = m_preview;
		}
		//----------------------------------------------------------------------------------------------------------------------
		public void SetRendererType(Renderer value)
		{
			// Ignored while running; the new renderer is used at the next start.
			if (m_previewRunning) return;
			m_preview = value;
			return;
		}
		//----------------------------------------------------------------------------------------------------------------------
		public int SetFileName(string file)
		{
			// Refused during recording, so the dump files cannot change mid-stream.
			if (m_recordRunning) return (int)ErrorType.Running;
			m_file = file;
			// Before a record graph exists only m_file is stored; StartRecord applies it after
			// building.
			if (m_vDump != null) ((IFileSinkFilter)m_vDump).SetFileName(file + ".264", null);
			if (m_aDump != null) ((IFileSinkFilter)m_aDump).SetFileName(file + ".wav", null);
			return (int)ErrorType.Success;
		}
		//----------------------------------------------------------------------------------------------------------------------
		public int SetSource(string src)
		{
			// The source is loaded only at build time, so changing it while running is refused.
			if (m_previewRunning) return (int)ErrorType.Running;
			m_src = src;
			return (int)ErrorType.Success;
		}
		//----------------------------------------------------------------------------------------------------------------------
		public int RegisterAudioCallback(SampleGrabberCB.callback cb)
		{
			// Unlike RegisterCallback, this returns NotRunning even when clearing, if no audio
			// grabber exists.
			if (m_aISample == null) return (int)ErrorType.NotRunning;
			if (cb != null)
			{
				m_aCallback = new SampleGrabberCB();
				m_aCallback.sampleEvent += cb;
				return m_aISample.SetCallback(m_aCallback, 0);
			}
			m_aCallback = null;
			return m_aISample.SetCallback(null, 0);
		}
		//----------------------------------------------------------------------------------------------------------------------
		public int SetAudioVolume(int dBVal)
		{
			if (m_aBasic != null)
			{
				// The input is clamped to -100..0 dB and scaled to hundredths of a decibel, so -20
				// becomes -2000 and 5 becomes 0.
				if (dBVal < -100) dBVal = -100;
				if (dBVal > 0) dBVal = 0;
				return m_aBasic.put_Volume(dBVal * 100);
			}
			// Without a graph nothing is set, yet Success is returned.
			return (int)ErrorType.Success;
		}
	}
}

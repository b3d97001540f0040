// A stand-in for the parts of printing that Mono's own System.Drawing lacks, patched in with Lib.Harmony
// once at the program's start and only when running on Mono: PageSettings.PrintableArea, always empty on
// Mono; the preview image of a landscape page, which Mono's PreviewPrintController makes upright; the
// text and images of a printed page, which libgdiplus places on the printer's page as if a unit were a point
// (text drawn into a layout rectangle is then clipped away): the pages of a StandardPrintController are
// drawn on a bitmap of the page instead, placed on the printer's page at the page's end; and a landscape
// job, which goes to CUPS as pages of their landscape size, not as upright pages with the option landscape:
// CUPS turns the pages after the first when they are already drawn landscape. Also the copy of a printer's
// paper sizes into an array of them, which Mono leaves unimplemented beside the untyped ICollection.CopyTo.
using System;
using System.Collections;
using System.Drawing;
using System.Drawing.Printing;
using HarmonyLib;

namespace MonoPrinting
{
    public static class Patches
    {
        static bool applied;
        /// <summary>The page being printed, its drawing surface and the printer's own surface.</summary>
        static Bitmap page;
        static Graphics pageGraphics, printer;
        /// <summary>Pixels of the printed page's bitmap to a hundredth of an inch: 300 dpi.</summary>
        const int Scale = 3;

        public static void Apply()
        {
            if (applied || Type.GetType("Mono.Runtime") == null) return;
            var harmony = new Harmony("stubs.monoprinting");
            harmony.Patch(AccessTools.PropertyGetter(typeof(PageSettings), nameof(PageSettings.PrintableArea)), postfix: new HarmonyMethod(typeof(Patches), nameof(PrintableArea)));
            harmony.Patch(AccessTools.Method(typeof(PreviewPrintController), nameof(PreviewPrintController.OnStartPage)), prefix: new HarmonyMethod(typeof(Patches), nameof(OnStartPage)));
            harmony.Patch(AccessTools.Method(typeof(StandardPrintController), nameof(StandardPrintController.OnStartPage)), postfix: new HarmonyMethod(typeof(Patches), nameof(OnStartPrintedPage)));
            harmony.Patch(AccessTools.Method(typeof(StandardPrintController), nameof(StandardPrintController.OnEndPage)),
                prefix: new HarmonyMethod(typeof(Patches), nameof(OnEndPrintedPage)), postfix: new HarmonyMethod(typeof(Patches), nameof(ReleasePage)));
            harmony.Patch(AccessTools.Method(typeof(PageSettings).Assembly.GetType("System.Drawing.Printing.PrintingServicesUnix"), "GetCupsOptions"),
                prefix: new HarmonyMethod(typeof(Patches), nameof(CupsOptions)));
            harmony.Patch(AccessTools.Method(typeof(PrinterSettings.PaperSizeCollection), nameof(PrinterSettings.PaperSizeCollection.CopyTo), new[] { typeof(PaperSize[]), typeof(int) }),
                prefix: new HarmonyMethod(typeof(Patches), nameof(CopyPaperSizes)));
            applied = true;
        }

        /// <summary>The printable area of a printer with no hard margins: the whole page, in hundredths of an inch.</summary>
        static void PrintableArea(PageSettings __instance, ref RectangleF __result)
        {
            __result = new RectangleF(PointF.Empty, PageSize(__instance));
        }

        /// <summary>The page's size in hundredths of an inch, as wide as its paper is high when landscape.</summary>
        static Size PageSize(PageSettings settings)
        {
            var paper = settings.PaperSize;
            return settings.Landscape ? new Size(paper.Height, paper.Width) : new Size(paper.Width, paper.Height);
        }

        /// <summary>A landscape page is previewed on an image as wide as its paper is high.</summary>
        static bool OnStartPage(PrintPageEventArgs e, ArrayList ___pageInfoList, ref Graphics __result)
        {
            if (!e.PageSettings.Landscape) return true;
            var size = PageSize(e.PageSettings);
            var page = new PreviewPageInfo(new Bitmap(size.Width, size.Height), size);
            ___pageInfoList.Add(page);
            __result = Graphics.FromImage(page.Image);
            __result.Clear(Color.White);
            return false;
        }

        /// <summary>A printed page is drawn on a white bitmap of the page at 300 dpi.</summary>
        static void OnStartPrintedPage(PrintPageEventArgs e, ref Graphics __result)
        {
            var size = PageSize(e.PageSettings);
            printer = __result;
            page = new Bitmap(size.Width * Scale, size.Height * Scale);
            pageGraphics = Graphics.FromImage(page);
            pageGraphics.Clear(Color.White);
            pageGraphics.ScaleTransform(Scale, Scale);
            __result = pageGraphics;
        }

        /// <summary>The bitmap covers the printer's page, measured in points as libgdiplus places images.</summary>
        static void OnEndPrintedPage()
        {
            var unit = printer.PageUnit;
            printer.PageUnit = GraphicsUnit.Point;
            printer.DrawImage(page, 0, 0, page.Width * 0.72f / Scale, page.Height * 0.72f / Scale);
            printer.PageUnit = unit;
        }

        /// <summary>A landscape job's options name the page as it is drawn: its paper turned, not landscape.</summary>
        static void CupsOptions(ref PageSettings page_settings)
        {
            if (!page_settings.Landscape) return;
            var size = PageSize(page_settings);
            page_settings = (PageSettings)page_settings.Clone();
            page_settings.PaperSize = new PaperSize(page_settings.PaperSize.PaperName, size.Width, size.Height);
            page_settings.Landscape = false;
        }

        /// <summary>The paper sizes copied through the collection's untyped CopyTo, which Mono implements.</summary>
        static bool CopyPaperSizes(PrinterSettings.PaperSizeCollection __instance, PaperSize[] paperSizes, int index)
        {
            ((ICollection)__instance).CopyTo(paperSizes, index);
            return false;
        }

        /// <summary>The bitmap is released only once the printer has ended its page.</summary>
        static void ReleasePage()
        {
            pageGraphics.Dispose();
            page.Dispose();
            page = null;
            pageGraphics = printer = null;
        }
    }
}

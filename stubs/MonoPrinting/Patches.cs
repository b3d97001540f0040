// A stand-in for two members of printing that Mono's own System.Drawing lacks, patched in with Lib.Harmony
// once at the program's start and only when running on Mono: PageSettings.PrintableArea, always empty on
// Mono, and the preview image of a landscape page, which Mono's PreviewPrintController makes upright.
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

        public static void Apply()
        {
            if (applied || Type.GetType("Mono.Runtime") == null) return;
            var harmony = new Harmony("stubs.monoprinting");
            harmony.Patch(AccessTools.PropertyGetter(typeof(PageSettings), nameof(PageSettings.PrintableArea)), postfix: new HarmonyMethod(typeof(Patches), nameof(PrintableArea)));
            harmony.Patch(AccessTools.Method(typeof(PreviewPrintController), nameof(PreviewPrintController.OnStartPage)), prefix: new HarmonyMethod(typeof(Patches), nameof(OnStartPage)));
            applied = true;
        }

        /// <summary>The printable area of a printer with no hard margins: the whole page, in hundredths of an inch.</summary>
        static void PrintableArea(PageSettings __instance, ref RectangleF __result)
        {
            var paper = __instance.PaperSize;
            __result = __instance.Landscape ? new RectangleF(0, 0, paper.Height, paper.Width) : new RectangleF(0, 0, paper.Width, paper.Height);
        }

        /// <summary>A landscape page is previewed on an image as wide as its paper is high.</summary>
        static bool OnStartPage(PrintPageEventArgs e, ArrayList ___pageInfoList, ref Graphics __result)
        {
            if (!e.PageSettings.Landscape) return true;
            var size = new Size(e.PageSettings.PaperSize.Height, e.PageSettings.PaperSize.Width);
            var page = new PreviewPageInfo(new Bitmap(size.Width, size.Height), size);
            ___pageInfoList.Add(page);
            __result = Graphics.FromImage(page.Image);
            __result.Clear(Color.White);
            return false;
        }
    }
}

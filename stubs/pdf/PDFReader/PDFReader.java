// Stand-in for the PDF reader tool the Word add-in starts: writes each page of a PDF (from a start
// page, so many pages) as a row "PageNum:n<TAB>Width:w<TAB>Height:h" and each glyph as a row
// "Text: c<TAB>x:..<TAB>y:..<TAB>w:..<TAB>h:..<TAB>font_size:.." (points, origin top left),
// a row "Text:  " between words, through Debian's PDFBox.
package PDFReader;

import java.io.*;
import java.nio.charset.StandardCharsets;
import java.util.List;
import org.apache.pdfbox.pdmodel.PDDocument;
import org.apache.pdfbox.pdmodel.PDPage;
import org.apache.pdfbox.text.PDFTextStripper;
import org.apache.pdfbox.text.TextPosition;

public class PDFReader extends PDFTextStripper {
    private final PrintWriter out;

    PDFReader(PrintWriter out) throws IOException {
        this.out = out;
        setSortByPosition(true);
    }

    @Override
    protected void startPage(PDPage page) throws IOException {
        int n = getCurrentPageNo();
        out.print("PageNum:" + n + "\tWidth:" + page.getMediaBox().getWidth() + "\tHeight:" + page.getMediaBox().getHeight() + "\n");
        System.out.println("PageNum: " + n);
    }

    @Override
    protected void writeString(String text, List<TextPosition> positions) {
        for (TextPosition t : positions) {
            String c = t.getUnicode().replaceAll("[\\t\\r\\n]", " ");
            out.print("Text: " + c + "\tx:" + t.getXDirAdj() + "\ty:" + (t.getYDirAdj() - t.getHeightDir()) + "\tw:" + t.getWidthDirAdj()
                      + "\th:" + t.getHeightDir() + "\tfont_size:" + t.getFontSizeInPt() + "\n");
        }
    }

    @Override
    protected void writeWordSeparator() {
        out.print("Text:  \n");
    }

    public static void main(String[] args) throws IOException {
        PDDocument doc;
        try {
            doc = PDDocument.load(new File(args[0]));
        } catch (IOException e) {
            System.out.println("PDF Open Security Error");
            return;
        }
        try (PrintWriter out = new PrintWriter(new OutputStreamWriter(new FileOutputStream(args[1]), StandardCharsets.UTF_8))) {
            PDFReader reader = new PDFReader(out);
            int start = Integer.parseInt(args[2]);
            reader.setStartPage(start);
            reader.setEndPage(Math.min(start + Integer.parseInt(args[3]) - 1, doc.getNumberOfPages()));
            reader.writeText(doc, new StringWriter());
        } finally {
            doc.close();
        }
    }
}

// Stand-in for the PDF reader tool the Word add-in starts: tells whether a PDF lets its text be
// taken (no password, extraction allowed) and how many pages it has, through Debian's PDFBox.
package PDFReader;

import java.io.File;
import org.apache.pdfbox.pdmodel.PDDocument;

public class PDFSecurtyChecker {
    public static void main(String[] args) {
        try (PDDocument doc = PDDocument.load(new File(args[0]))) {
            boolean ok = !doc.isEncrypted() && doc.getCurrentAccessPermission().canExtractContent();
            System.out.println("Access permission >> " + ok);
            System.out.println("Page Count: >> " + doc.getNumberOfPages());
        } catch (Exception e) {
            System.out.println("Access permission >> false");
        }
    }
}
